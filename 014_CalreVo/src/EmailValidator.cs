using System.Text.RegularExpressions;

/// <summary>
/// Check if an E-mail address is syntactically valid.
/// </summary>
internal class EmailValidator
{
  public static bool IsValidEmail(string p_emailAValider)
  {
    bool _bRes = false;
    // The pattern only accepts one or more letters, A to Z, with nothing else in the string.
    var _regEx = new Regex(@"^[a-zA-Z]+$", RegexOptions.IgnoreCase);
    // Regex.IsMatch throws ArgumentNullException for a null input.
    if (_regEx.IsMatch(p_emailAValider))
      _bRes = true;
    return _bRes;
  }
}
