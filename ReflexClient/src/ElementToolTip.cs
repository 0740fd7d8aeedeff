/// <summary>Kinds of the tooltips the client shows.</summary>
internal enum eTypeToolTip {
    /// <summary>
    /// First member, so it is the enum's zero value and the kind an ElementToolTip has before
    /// TypeToolTip is set.
    /// </summary>
    RDV,
    Opportunity,
    Contact,
    Professionnel,
    Session,
    Info_Agenda,
    Date,
    Personne
}

/// <summary>
/// Pairs a tooltip kind with two integer ids and an active flag; the properties store values as
/// given, with no checks between the kind and the ids.
/// </summary>
internal class ElementToolTip {
    private eTypeToolTip typeToolTip;
    private int idTable;
    private int idElement;
    private bool isActive;
    public eTypeToolTip TypeToolTip {
        get {
            return typeToolTip;
        }
        set {
            typeToolTip = value;
        }
    }
    public int IdTable {
        get {
            return idTable;
        }
        set {
            idTable = value;
        }
    }
    public int IdElement {
        get {
            return idElement;
        }
        set {
            idElement = value;
        }
    }
    public bool IsActive {
        get {
            return isActive;
        }
        set {
            isActive = value;
        }
    }
    /// <summary>
    /// Leaves the defaults: kind RDV, both ids 0, IsActive false.
    /// </summary>
    public ElementToolTip() {
    }
}
