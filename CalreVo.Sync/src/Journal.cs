using System;
using System.Collections.Generic;
using System.Text;
using System.Reflection;

//
// Summary:
//     Structure qui représente une entrée du journal
internal class JournalEntry
{
  //
  // Summary:
  //     Représente le type du message du journal
  private LogLevel SvTypeMessage;
  //
  // Summary:
  //     Représente un message du journal
  private string SvMessage;
  //
  // Summary:
  //     Représente la date et l'heure de création de l'entrée du journal
  private DateTime SvDateHeure;

  //
  // Summary:
  //     Obtient le type du message du journal
  //
  // Value:
  //     Un LogLevel représentant le type du message du journal.
  public LogLevel Status
  {
    get
    {
      return SvTypeMessage;
    }
    private set
    {
      SvTypeMessage = value;
    }
  }
  //
  // Summary:
  //     Obtient un message du journal
  //
  // Value:
  //     Un System.String représentant un message du journal.
  public string Description
  {
    get
    {
      return SvMessage;
    }
    private set
    {
      SvMessage = value;
    }
  }
  //
  // Summary:
  //     Obtient la date et l'heure de création de l'entrée du journal
  //
  // Value:
  //     Un System.DateTime représentant la date et l'heure de création de l'entrée du
  //     journal
  public DateTime Timestamp
  {
    get
    {
      return SvDateHeure;
    }
    private set
    {
      SvDateHeure = value;
    }
  }

  //
  // Summary:
  //     Initialise une nouvelle instance de la classe JournalEntry
  //
  // Parameters:
  //   p_typeMessage:
  //     Un LogLevel représentant le type du message du journal
  //
  //   p_sMessage:
  //     Un System.String représentant un message du journal
  public JournalEntry(LogLevel p_typeMessage, string p_sMessage)
  {
    // A null message becomes an empty string, so Description is never null and BuildReport can
    // always append it.
    if (p_sMessage == null)
    {
      p_sMessage = String.Empty;
    }
    Description = p_sMessage;
    // Stored in UTC; BuildReport converts to local time only when printing.
    Timestamp = System.DateTime.UtcNow;
    Status = p_typeMessage;
  }
}

/// <summary>
/// Ordered list of log entries; order of insertion is the order of the report.
/// </summary>
internal class Journal
{
  private List<JournalEntry> Entrees;

  public Journal()
  {
    Entrees = new List<JournalEntry>();
  }

  public void Clear()
  {
    Entrees.Clear();
  }

  public void Add(LogLevel p_typeMessage, string p_sMessage)
  {
    Entrees.Add(new JournalEntry(p_typeMessage, p_sMessage));
  }
  //
  // Summary:
  //     Ajoute une entrée au journal décrivant les propriétés d'un objet
  //
  // Parameters:
  //   p_typeMessage:
  //     Un LogLevel représentant le type de l'entrée
  //
  //   p_objException:
  //     Un System.Object représentant un objet à écrire dans le journal.
  //
  //
  //   p_niveauArret:
  //     Un System.Int32 représentant le niveau où s'arrête la sérialisation des objets.
  //
  // Exceptions:
  //   System.ArgumentException:
  //     p_niveauArret est inférieur à 1.
  public void AddReflected(LogLevel p_typeMessage, object p_objException, int p_niveauArret)
  {
    // A stop level below 1 would make DescribeObject return an empty string at level 0, so it is
    // rejected up front.
    if (p_niveauArret < 1)
      throw new ArgumentException("lb.ExceptionPasExep");

    string _sDetails = DescribeObject(p_objException, 0, p_niveauArret);
    Add(p_typeMessage, _sDetails);
  }

  //
  // Summary:
  //     Récupère le contenu du journal sous forme de chaîne de caractères.
  //
  // Parameters:
  //   p_bInclureTypeEtDate:
  //     Un System.Boolean déclarant si les dates d'écriture des entrées du journal
  //     doivent être inclues (sauf pour la première entrée).
  //
  //   p_bInclureProps:
  //     Un System.Boolean déclarant si les entrées de type LogLevel.EffacerApresSync
  //     doivent être inclues.
  //
  // Returns:
  //     Un System.String représentant le journal sous forme de chaîne de caractères.
  public string BuildReport(bool p_bInclureTypeEtDate = true, bool p_bInclureProps = true)
  {
    int _cpt = 0;
    var _sb = new StringBuilder();

    // Entries are visited in insertion order, so the report keeps the order in which they were
    // added.
    while (_cpt < Entrees.Count)
    {
      // With p_bInclureProps false, only EffacerApresSync entries are dropped; every other status
      // is still written.
      if (p_bInclureProps || Entrees[_cpt].Status != LogLevel.EffacerApresSync)
      {
        // The first entry (index 0) never gets a timestamp, even when dates are requested; the
        // index counts skipped entries too.
        if (p_bInclureTypeEtDate && (_cpt > 0))
        {
          // Example: an entry created at 08:15:00 UTC on a machine at UTC+2 prints as "[..
          // 10:15:00]".
          _sb.Append(Entrees[_cpt].Timestamp.ToLocalTime().ToString("[dd/MM/yyyy HH:mm:ss]") + " ");
        }

        _sb.Append(sDescriptionStatut(Entrees[_cpt].Status) + " : ");
        _sb.Append(Entrees[_cpt].Description + Environment.NewLine);
      }

      _cpt += 1;
    }

    return _sb.ToString();
  }

  public bool HasPendingEntries()
  {
    // Only the two error levels count; EffacerApresSync and any other status never make this true.
    return Entrees.Exists(entree => (entree.Status == LogLevel.ErreurControleable || entree.Status == LogLevel.ErreurFatale));
  }

  public override string ToString()
  {
    return BuildReport(true, true);
  }

  /// <summary>
  /// Builds a new journal; entries of a come before those of b, and neither operand is modified.
  /// The JournalEntry objects themselves are shared, not copied.
  /// </summary>
  public static Journal operator +(Journal p_journal_a, Journal p_journal_b)
  {
    var _res = new Journal();

    _res.Entrees.AddRange(p_journal_a.Entrees);
    _res.Entrees.AddRange(p_journal_b.Entrees);

    return _res;
  }

  //
  // Summary:
  //     Construit une chaîne représentant les différents niveaux d'un objet, sous
  //     la forme d'un arbre.
  //
  // Parameters:
  //   p_Objet:
  //     Un System.Object représentant un objet dont il faut construire une représentation
  //     textuelle.
  //
  //
  //   p_niveauDepart:
  //     Un System.Int32 représentant le niveau de l'objet passé en paramètre.
  //
  //   p_niveauArret:
  //     Un System.Int32 représentant le niveau où s'arrête la description.
  //
  // Returns:
  //     Un System.String représentant les diffréents niveaux de l'objet, sous la forme
  //     d'un arbre.
  public string DescribeObject(object p_Objet, int p_niveauDepart, int p_niveauArret)
  {
    int _cptProps;
    string _indent;

    var _sRetour = new StringBuilder();

    string _sNL = Environment.NewLine;

    // Recursion stops once the level reaches the stop level; with start 0 and stop 1, only the
    // top-level properties are listed.
    if (p_niveauDepart >= p_niveauArret)
      return _sRetour.ToString();

    // p_Objet must not be null; GetType would throw here.
    var _Type = p_Objet.GetType();

    _sRetour.AppendFormat("{0}{1}", _Type, _sNL);

    // Only public instance and static properties are listed.
    var _propInfos = _Type.GetProperties();

    for (_cptProps = 0; _cptProps < _propInfos.Length; _cptProps++)
    {
      // A property whose getter throws (or an indexed property, called with no index) is skipped
      // silently, and the loop moves on.
      try
      {
        var _objet = _propInfos[_cptProps].GetValue(p_Objet, null);

        _indent = String.Empty;
        // Level 0 has no indent; level n gets n-1 blocks of four spaces before the marker.
        if (p_niveauDepart > 0)
          _indent = new StringBuilder("▪  ").Insert(0, "    ", p_niveauDepart - 1).ToString();

        if (_objet != null)
        {
          var _propValue = _objet.ToString();
          if (_objet is string)
            _propValue = "\"" + _propValue + "\"";

          _sRetour.AppendFormat("{0}▪ {1}: {2}{3}", _indent, _propInfos[_cptProps].Name, _propValue, _sNL);
          try
          {
            if ((_objet is System.Collections.ICollection))
            {
              int _iIndex = 0;
              string _sIndexItem = null;
              foreach (var _objetColl in ((System.Collections.ICollection)_objet)) {
                _sIndexItem = String.Format("{0}[{1}]", _propInfos[_cptProps].Name, _iIndex);
                // Collection items are indented one level deeper than their property and described
                // two levels deeper.
                _indent = new StringBuilder("▪  ").Insert(0, "    ", p_niveauDepart).ToString();
                _sRetour.AppendFormat("{0}▪ {1}: {2}{3}", _indent, _sIndexItem, _objetColl.ToString(), _sNL);
                _sRetour.Append(DescribeObject(_objetColl, p_niveauDepart + 2, p_niveauArret));

                _iIndex++;
              }
            }
            // The collection object itself is also described one level down, after its items.
            _sRetour.Append(DescribeObject(_objet, p_niveauDepart + 1, p_niveauArret));
          }
          catch
          {
          }
        }
        else
        {
          // A null property value is still listed, with an empty value.
          _sRetour.AppendFormat("{0}▪ {1}: {2}{3}", _indent, _propInfos[_cptProps].Name, "", _sNL);
        }
      }
      catch
      {
      }
    }
    return _sRetour.ToString();
  }

  private string sDescriptionStatut(LogLevel p_statut)
  {
    string _sDescription = String.Empty;

    // A status not listed here prints as "[] ".
    switch (p_statut)
    {
      case LogLevel.EffacerApresSync:
        _sDescription = "Information";
        break;
      case LogLevel.ErreurControleable:
        _sDescription = "Erreur";
        break;
      case LogLevel.ErreurFatale:
        _sDescription = "Erreur fatale";
        break;
    }

    _sDescription = "[" + _sDescription + "] ";
    return _sDescription;
  }
}
