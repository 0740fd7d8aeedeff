' Applies, inside one transaction, each registered database update script whose source version and
' revision match the base's current state, recording the new version and revision after each one.
' Execute_Mise_A_Jour drives the run: it reads the state with Lecture_Version_Base and
' Lecture_Revision_Base, runs each matching script, writes the new state with
' Mise_A_Jour_Version_Base and Mise_A_Jour_Revision_Base, and then calls an optional non-public
' hook method named after the resulting version. The connection field is shared by all these
' methods and must be open before the transaction starts.
Imports System.Reflection

Partial Public MustInherit Class claDataScript

#Region " Déclarations "

#End Region

#Region " Méthodes "

#Region " Méthodes mises à jour "

#Region " Méthode Principale "

  ''' <summary>
  ''' Returns True only after Commit. It returns False when there is no connection, the connection
  ''' cannot be opened, a script fails, or the stored version cannot be read or parsed.
  ''' </summary>
  Public Function Execute_Mise_A_Jour(Optional p_DataConnection As claDataConnection = Nothing) As Boolean

    Dim Resultat As Boolean

    Dim intRevisionBaseARappliquer As Integer

    Dim oVersionLue As New Version
    Dim oVersionARappliquer As New Version
    Dim oVersionResultat As New Version

    Dim oVersionBasePreMiseAJour As New Version
    Dim intRevisionBasePreMiseAJour As Integer

    Dim intNumScriptARappliquer As Integer

    Dim intNumScriptCourant As Integer
    Dim oInformationScriptCourant As stInformationScript

    Dim oliMethod As MethodInfo()
    Dim intMethod As Integer
    Dim oMethod As MethodInfo
    Dim strNomMethode As String

    ' A connection passed in replaces the stored one, so a later call without an argument reuses
    ' it.
    If p_DataConnection IsNot Nothing _
    Then
      Me._oDataConnection = p_DataConnection
    End If

    If Me._oDataConnection Is Nothing _
    Then
      Resultat = False
      Return Resultat
    End If

    If Me._oDataConnection.IsReady() = False _
    Then
      Try
        Me._oDataConnection.Open()
      Catch p_Exception As Exception

        Resultat = False
        Return Resultat
      End Try
    End If

    Me._oDataConnection.BeginTransaction()

    If Me.Lecture_Version_Base(oVersionLue) = False Then
      Resultat = False
      Return Resultat
    End If

    ' A missing or non-numeric revision counts as 0, so a base with no revision row matches
    ' scripts whose application revision is 0.
    intRevisionBasePreMiseAJour = Me.Lecture_Revision_Base()

    intRevisionBaseARappliquer = intRevisionBasePreMiseAJour

    ' The starting state is kept so it can be written back when any step fails.
    oVersionBasePreMiseAJour = CType(oVersionLue.Clone, Version)

    ' With an empty list the loop does not run and the transaction is committed unchanged.
    intNumScriptARappliquer = Me.Scripts.Count - 1

    ' Scripts are tried once each, in list order, against the state left by the previous script. A
    ' 1.0.0 to 1.1.0 script followed by a 1.1.0 to 1.2.0 script both run in one call, but the
    ' second is skipped if the order is reversed.
    For intNumScriptCourant = 0 To intNumScriptARappliquer

      oInformationScriptCourant = Me.Scripts(intNumScriptCourant)

      If Version.TryParse(oInformationScriptCourant.strNumVersionApplication, oVersionARappliquer) = False _
      Then
        Continue For
      End If

      If Version.TryParse(oInformationScriptCourant.strNumVersionResultat, oVersionResultat) = False Then
        Continue For
      End If

      ' A script runs when its result revision is 0 or its application revision equals the current
      ' one. For example, at revision 2 a script going from 2 to 3 runs and one going from 1 to 2
      ' is skipped.
      If (oInformationScriptCourant.intNumRevisionResultat = 0 OrElse oInformationScriptCourant.intNumRevisionApplication = intRevisionBaseARappliquer) = False Then
        Continue For
      End If

      If (oVersionARappliquer <> oVersionLue) = True Then
        Continue For
      End If

      If Me.Mise_A_Jour(oInformationScriptCourant.strChemin) = False Then
        Me._oDataConnection.Rollback()

        Me.Mise_A_Jour_Version_Base(oVersionBasePreMiseAJour)
        Me.Mise_A_Jour_Revision_Base(intRevisionBasePreMiseAJour)

        Resultat = False
        Return Resultat
      End If

      If Me.Mise_A_Jour_Version_Base(oVersionResultat) = True Then
        oVersionLue = oVersionResultat
      Else
        Me._oDataConnection.Rollback()

        Me.Mise_A_Jour_Version_Base(oVersionBasePreMiseAJour)
        Me.Mise_A_Jour_Revision_Base(intRevisionBasePreMiseAJour)

        Resultat = False
        Return Resultat
      End If

      If Me.Mise_A_Jour_Revision_Base(oInformationScriptCourant.intNumRevisionResultat) = True Then
        intRevisionBaseARappliquer = oInformationScriptCourant.intNumRevisionResultat
      Else
        Me._oDataConnection.Rollback()

        Me.Mise_A_Jour_Version_Base(oVersionBasePreMiseAJour)
        Me.Mise_A_Jour_Revision_Base(intRevisionBasePreMiseAJour)

        Resultat = False
        Return Resultat
      End If

      ' The hook name is built from the result, so version 2.1.0 with revision 3 calls
      ' Mise_A_Jour_2_1_0_3. It is invoked with no arguments, so it must take no parameters.
      oliMethod = Me.GetType.GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic)

      For intMethod = 0 To oliMethod.Length - 1
        oMethod = oliMethod(intMethod)

        strNomMethode = "Mise_A_Jour_" & oVersionResultat.Major & "_" & oVersionResultat.Minor & "_" & oVersionResultat.Build & "_" & oInformationScriptCourant.intNumRevisionResultat

        If oMethod.Name = strNomMethode _
        Then
          oMethod.Invoke(Me, Nothing)
        End If
      Next
    Next

    Me._oDataConnection.Commit()

    Resultat = True

    Return Resultat
  End Function

#End Region

#Region " Méthodes Versions de bases "

  ' Méthode de mise à jour de la Version de base.
  Protected Overridable Function Mise_A_Jour_Version_Base(ByRef p_VersionBase As Version) As Boolean

    ' Writes only Major.Minor.Build into the VERSION column of the INFORMATION row whose key is
    ' Version. The {2} and {3} placeholders receive empty strings, so the SQL depends on the
    ' literal spaces.
    Dim strScriptMiseAJourVersionBase As String

    strScriptMiseAJourVersionBase = String.Format(
                                    "UPDATE {3}INFORMATION {2}" _
                                    & "SET {2}VERSION = '{0}' {2}" _
                                    & "WHERE {2}CLE = '{1}'",
                                    p_VersionBase.Major & "." & p_VersionBase.Minor & "." & p_VersionBase.Build, "Version",
                                    "",
                                    "")

    Return Me.RunJournalCommand(strScriptMiseAJourVersionBase)
  End Function

  ' Méthode de mise à jour de la Revision de base.
  Protected Overridable Function Mise_A_Jour_Revision_Base(ByRef p_RevisionBase As Integer) As Boolean

    Dim strScriptMiseAJourRevisionBase As String
    Dim strScriptMiseAJourRevisionBase_bis As String

    strScriptMiseAJourRevisionBase = String.Format(
                                     "UPDATE {3}INFORMATION {2}" _
                                     & "SET {2}VERSION = '{0}' {2}" _
                                     & "WHERE {2}CLE = '{1}'",
                                     p_RevisionBase, "Revision",
                                     "",
                                     "")

    ' If the UPDATE command reports failure, the Revision row is inserted instead. The result of
    ' that INSERT becomes the result of the method.
    If Me.RunJournalCommand(strScriptMiseAJourRevisionBase) = False _
    Then
      strScriptMiseAJourRevisionBase_bis = String.Format(
                                           "INSERT INTO {3}INFORMATION {2}" _
                                           & "({2}CLE, {2}VERSION) VALUES {2}" _
                                           & "('{1}', '{0}')",
                                           p_RevisionBase, "Revision",
                                           "",
                                           "")

      Return Me.RunJournalCommand(strScriptMiseAJourRevisionBase_bis)
    End If

    Return True
  End Function

  ' Méthode de lecture de la Version de base.
  Protected Overridable Function Lecture_Version_Base(ByRef p_VersionBase As Version) As Boolean

    ' Fails when the query yields no value or when the text is not a valid Version, for example an
    ' empty string.
    Dim strVersionBase As String = String.Empty
    Dim strScriptLectureVersionBase As String

    strScriptLectureVersionBase = String.Format(
                                  "SELECT {1}VERSION {1}" _
                                  & "FROM {2}INFORMATION {1}" _
                                  & "WHERE {1}CLE = '{0}' {1}" _
                                  & "ORDER BY {1}VERSION",
                                  "Version",
                                  "",
                                  "")

    If Me.TryGetScalarValue(strScriptLectureVersionBase, strVersionBase) = False _
    Then
      Return False
    End If

    If Version.TryParse(strVersionBase, p_VersionBase) = False _
    Then
      Return False
    End If

    Return True
  End Function

  ' Méthode de lecture de la Revision de base.
  Protected Overridable Function Lecture_Revision_Base() As Integer

    Dim intRevisionBase As Integer

    Dim strRevisionBase As String = String.Empty

    Dim strScriptLectureRevisionBase As String

    ' The revision is stored as text in the same VERSION column, under the key Revision.
    strScriptLectureRevisionBase = String.Format(
                                   "SELECT {1}VERSION {1}" _
                                   & "FROM {2}INFORMATION {1}" _
                                   & "WHERE {1}CLE = '{0}'",
                                   "Revision",
                                   "",
                                   "")

    If Me.TryGetScalarValue(strScriptLectureRevisionBase, strRevisionBase) = False _
    Then
      Return 0
    End If

    If Integer.TryParse(strRevisionBase, intRevisionBase) = False _
    Then
      Return 0
    End If

    Return intRevisionBase
  End Function

#End Region

#End Region

#End Region

End Class
