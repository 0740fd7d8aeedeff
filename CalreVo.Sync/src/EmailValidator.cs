using System.Text.RegularExpressions;

/// <summary>
/// Check if an E-mail address is syntactically valid.
/// </summary>
internal class EmailValidator
{
  public static bool IsValidEmail(string p_emailAValider)
  {
    bool _bRes = false;
    // A local part, one @, then a domain with at least one dot; no spaces anywhere.
    var _regEx = new Regex(@"^[^@\s]+@[^@\s]+\.[^@\s]+$", RegexOptions.IgnoreCase);
    // Regex.IsMatch throws ArgumentNullException for a null input.
    if (_regEx.IsMatch(p_emailAValider))
      _bRes = true;
    return _bRes;
  }
}
