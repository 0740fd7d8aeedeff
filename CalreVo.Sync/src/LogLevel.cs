/// <summary>
/// Type d'une entrée du journal: EffacerApresSync pour les informations et traces, que
/// Journal.BuildReport n'écrit qu'à la demande; les deux niveaux d'erreur comptent pour
/// Journal.HasPendingEntries.
/// </summary>
internal enum LogLevel
{
  EffacerApresSync,
  ErreurControleable,
  ErreurFatale
}
