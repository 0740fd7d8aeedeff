Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Xml

Partial Public MustInherit Class claDataScript

#Region " Code initiaux "


#End Region

#Region " Propriétés Internes "

#End Region

#Region " Propriétés Protected "

#End Region

#Region " Propriétés Privées "
#End Region

#Region " Methodes Private "

    ''' <summary>
    ''' Reads each child item of Element, gathers a first value, a second value and a target from
    ''' its sub-elements and, when a target is present, builds a statement with BuildEntryScript and
    ''' runs it through RunJournalQuery; the first failing run returns False, otherwise True,
    ''' including for an element with no children.
    ''' </summary>
    Private Function ParseEntries(ByVal Element As XmlElement) As Boolean

        Dim Str_Valeur1, Str_Valeur2, Str_Cible, Str_RequeteFinale As String
        Dim Str_NomNoeud As String

        Str_Valeur2 = String.Empty
        Str_Cible = String.Empty
        Str_Valeur1 = ""
        Str_RequeteFinale = String.Empty

        ' Children are cast to XmlElement, so a comment or text node inside Element raises
        ' InvalidCastException.
        For Each Noeud1 As XmlElement In Element.ChildNodes

            If Noeud1.Name = "" Then

                '--> Sous élements
                For Each Noeud2 As XmlElement In Noeud1.ChildNodes

                    Str_NomNoeud = Noeud2.Name
                    Select Case Str_NomNoeud

                        Case ""
                            ' The first value is only replaced by non-blank text, so a
                            ' whitespace-only sub-element leaves the earlier value in place.
                            If Noeud2.InnerText.Trim <> String.Empty Then
                                Str_Valeur1 = Noeud2.InnerText
                            End If

                        Case ""
                            Str_Valeur2 = Noeud2.InnerText

                        Case ""
                            Str_Cible = Noeud2.InnerText

                    End Select

                Next
                '<--- sous élements

                If Str_Cible <> String.Empty Then
                    ' One statement per item, in document order; items after a failed run are not
                    ' reached.
                    Str_RequeteFinale = BuildEntryScript(Str_Valeur1, Str_Valeur2, Str_Cible)
                    If Not RunJournalQuery(Str_RequeteFinale) Then
                        Return False
                    End If
                End If

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Concatenates a header formatted from the target with a body formatted from the first value,
    ''' second value and target, in that argument order, then appends a closing fragment.
    ''' </summary>
    Private Function BuildEntryScript(ByVal Valeur1 As String, ByVal Valeur2 As String, ByVal Cible As String) As String

        Dim str_Return As String = String.Empty
        str_Return = String.Format("", Cible) + String.Format("", Valeur1, Valeur2, Cible)
        str_Return += ""

        Return str_Return

    End Function

    ''' <summary>
    ''' Same walk as ParseEntries but built with BuildStatement: items without a target are skipped
    ''' and the first failed RunJournalQuery ends the walk with False.
    ''' </summary>
    Private Function ParseDatabaseEntries(ByVal Element As XmlElement) As Boolean

        Dim Str_Valeur1, Str_Valeur2, Str_Cible, Str_Valeur3, Str_RequeteFinale As String
        Dim Str_NomNoeud As String

        Str_Valeur2 = String.Empty
        Str_Cible = String.Empty
        Str_Valeur3 = String.Empty
        Str_Valeur1 = ""
        Str_RequeteFinale = String.Empty

        For Each Noeud1 As XmlElement In Element.ChildNodes

            ' Target and first value are cleared for every item so a previous item's values are
            ' not reused; the second and third values are not cleared and keep their last value.
            Str_Cible = String.Empty
            Str_Valeur1 = ""

            If Noeud1.Name = "" Then

                '--> Sous élements
                For Each Noeud2 As XmlElement In Noeud1.ChildNodes

                    Str_NomNoeud = Noeud2.Name
                    Select Case Str_NomNoeud

                        Case ""
                            If Noeud2.InnerText.Trim <> String.Empty Then
                                Str_Valeur1 = Noeud2.InnerText
                            End If

                        Case ""
                            Str_Valeur2 = Noeud2.InnerText

                        Case ""
                            Str_Cible = Noeud2.InnerText

                    End Select

                Next
                '<--- sous élements

                If Str_Cible = String.Empty Then Continue For

                ' BuildStatement chooses its body from which values are non-blank.
                Str_RequeteFinale = BuildStatement(Str_Valeur1, Str_Valeur2, Str_Cible)
                If RunJournalQuery(Str_RequeteFinale) Then Continue For

                Return False

            ElseIf Noeud1.Name = "" Then

                '--> Sous élements
                For Each Noeud2 As XmlElement In Noeud1.ChildNodes

                    Str_NomNoeud = Noeud2.Name
                    Select Case Str_NomNoeud

                        Case ""
                            If Noeud2.InnerText.Trim <> String.Empty Then
                                Str_Valeur1 = Noeud2.InnerText
                            End If

                        Case ""
                            Str_Valeur2 = Noeud2.InnerText

                        Case ""
                            Str_Cible = Noeud2.InnerText

                        Case ""
                            Str_Valeur3 = Noeud2.InnerText

                    End Select

                Next
                '<--- sous élements

                If Str_Cible <> String.Empty Then
                    Str_RequeteFinale = BuildDetailedStatement(Str_Valeur1, Str_Valeur2, Str_Cible, Str_Valeur3)
                    If Not RunJournalQuery(Str_RequeteFinale) Then
                        Return False
                    End If
                End If

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' After the target header, picks one of three bodies: first value non-blank gives a body from
    ''' first value, second value and target; only the second non-blank gives one from second value
    ''' and target; both blank gives one from the target alone. Example: ("", "x", "T") takes the
    ''' middle branch. A Nothing value reaching Trim raises NullReferenceException.
    ''' </summary>
    Private Function BuildStatement(ByVal Valeur1 As String, ByVal Valeur2 As String, ByVal Cible As String) As String

        Dim str_Return As String = String.Empty
        str_Return = String.Format("", Cible)

        If Valeur1.Trim.Length <> 0 Then
            str_Return += String.Format("", Valeur1, Valeur2, Cible)
        ElseIf Valeur2.Trim.Length <> 0 Then
            str_Return += String.Format("", Valeur2, Cible)
        Else
            str_Return += String.Format("", Cible)
        End If

        str_Return += ""

        Return str_Return

    End Function

    ''' <summary>
    ''' Like BuildEntryScript, with the third value passed to the body format after the target.
    ''' </summary>
    Private Function BuildDetailedStatement(ByVal Valeur1 As String, ByVal Valeur2 As String, ByVal Cible As String, ByVal Valeur3 As String) As String

        Dim str_Return As String = String.Empty
        str_Return = String.Format("", Cible) + String.Format("", Valeur1, Valeur2, Cible, Valeur3)
        str_Return += ""

        Return str_Return

    End Function

    ''' <summary>
    ''' Runs the text of the matching sub-elements of each item as queries through RunJournalQuery
    ''' and returns False at the first failure; an element with no items gives True.
    ''' </summary>
    Private Function HasValidItems(ByVal Element As XmlElement) As Boolean

        Dim Str_Requete As String = ""
        Dim Str_NomNoeud As String

        For Each Noeud1 As XmlElement In Element.ChildNodes

            If Noeud1.Name = "" Then

                '--> Sous élements
                For Each Noeud2 As XmlElement In Noeud1.ChildNodes

                    Str_NomNoeud = Noeud2.Name
                    If Str_NomNoeud = "" Then
                        Str_Requete = Noeud2.InnerText
                    End If

                    If Str_Requete <> String.Empty Then
                        If Not RunJournalQuery(Str_Requete) Then
                            Return False
                        End If
                    End If

                Next
                '<--- sous élements

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Accepts every pair; both arguments are ignored.
    ''' </summary>
    Private Function IsAcceptable(ByVal Valeur1 As String, ByVal Valeur2 As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns the lowest free database number as text after a fixed prefix, walking the bases
    ''' listed for the server with the stored credentials and stopping at the first gap. Example:
    ''' numbers 1, 2, 4 stop at 4 because 4 &gt; 2 + 1, giving 3; 1, 2, 3 give 4; an empty list
    ''' gives 1. The gap search relies on ListeBases being in ascending Numero_Base order.
    ''' </summary>
    Private Function NextDatabaseName(ByVal ServerName As String) As String
        Dim Instance As claInstanceSQLSERVER
        Dim BaseEnCours As claBaseSQLSERVER
        Dim Noeud As Integer

        Noeud = 0

        Dim List As claCollectionBasesSQLSERVER
        Instance = New claInstanceSQLSERVER

        Instance.NomServeur = ServerName
        Instance.NomInstance = ""
        'Récupération de la liste des bases


        List = New claCollectionBasesSQLSERVER(Instance, "", UserName, Password)
        '-----------------
        'Récupère la liste
        '-----------------

        For Each BaseEnCours In List.ListeBases
            If BaseEnCours.Numero_Base > Noeud + 1 Then
                Exit For
            End If

            Noeud = BaseEnCours.Numero_Base

        Next

        'Ajoute le suivant

        Noeud = Noeud + 1

        'Construit la base avec le suivant

        NextDatabaseName = "" & Noeud.ToString

    End Function
#End Region

#Region " Methodes Friend "

#End Region

#Region " Methodes Protected "

    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Function BuildConnectionString(ByVal ServerName As String, ByVal InstanceName As String) As String
        ' When no user name is set, the script credentials from application settings are copied
        ' into UserName and Password and stay there for later calls.
        If UserName = String.Empty Then
            UserName = My.MySettings.Default.ScriptUserId
            Password = My.MySettings.Default.ScriptPassword
        End If
        ' Example: server "SRV" and instance "SQL01" give "Server=SRV\SQL01; Database=master; user
        ' id=...; password=...;".
        Return "Server=" & ServerName & _
        "\" & InstanceName & "; Database=master; " & "user id=" & UserName & "; " & "password=" & Password & ";"
    End Function
#End Region

End Class
