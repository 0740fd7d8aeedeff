/// <summary>
/// Stand-in for the hidden-string helper: it decodes nothing and returns its argument, the number
/// of the string, as text.
/// </summary>
internal static class StringTable
{
  internal static string sj(int p_numChaine)
  {
    return p_numChaine.ToString();
  }
}
