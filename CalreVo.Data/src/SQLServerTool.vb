' Builds SQL Server scripts to back up, verify, restore and shrink a database, schedule weekly SQL
' Agent backup jobs, rebuild indexes, and create or drop tables. Each LoadScript_ method replaces
' the shared list al_ScriptTool with new statements in the order they should run. A caller calls
' one method and reads the list before the next call overwrites it. Names inside brackets pass
' through Escape_Identifier and values inside quotes pass through Escape_Literal. Job methods
' switch to msdb for the Agent procedures and end with a USE back to the named database.
Imports System.IO

Public Class SQLServerTool

#Region "Manip de la Base de données : Backuper/Restorer"

    ''' <summary>
    ''' Holds only the output of the latest LoadScript_ call; each call assigns a new ArrayList of
    ''' strings, one statement or batch per entry.
    ''' </summary>
    Public Shared al_ScriptTool As ArrayList

    'Sauvegarde d'une Base
    Public Shared Sub LoadScript_BackupBase(ByVal p_NomBase As String, ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String)
        Dim str As String

        'Repertoire de Backup toujours terminé par un \
        p_RepertoireBackup = Add_SeparatorFinalRep(p_RepertoireBackup)

        ' ---------------------------------------------------------------------
        '  Traitement de la création du Backup de la Base de Données
        ' ---------------------------------------------------------------------
        al_ScriptTool = New ArrayList()

        With al_ScriptTool

            ' With directory "D:\Bak\" and file "Base.bak" this gives to DISK = 'D:\Bak\Base.bak';
            ' a quote in the path is doubled so the literal stays closed.
            str = "Backup Database [" + Escape_Identifier(p_NomBase) + "] " _
                + "to DISK = '" + Escape_Literal(p_RepertoireBackup + p_FichierBackup) + "'"


            .Add(str)

        End With

    End Sub

    'Verification d'une sauvegarde d'une Base
    Public Shared Sub LoadScript_VerifBackupBase(ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String)
        Dim str As String

        'Repertoire de Backup toujours terminé par un \
        p_RepertoireBackup = Add_SeparatorFinalRep(p_RepertoireBackup)

        al_ScriptTool = New ArrayList()
        With al_ScriptTool

            ' ---------------------------------------------------------------------
            '  Traitement de la vérification du Backup de la Base de Données
            ' ---------------------------------------------------------------------

            'Lecture entête du backup
            str = "Restore HEADERONLY" _
                + " from DISK = '" + Escape_Literal(p_RepertoireBackup + p_FichierBackup) + "'" _
                + " With MEDIAPASSWORD = ''"

            ' HEADERONLY only reads the backup header and returns one row per backup set on the
            ' media, so the file is checked without touching any database.
            .Add(str)

        End With

    End Sub

    'Restauration d'une Base
    Public Shared Sub LoadScript_RestoreBase(ByVal p_NomBase As String, ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String)
        Dim str As String

        al_ScriptTool = New ArrayList
        With al_ScriptTool

            ' ---------------------------------------------------------------------
            ' pour l'instant de restaurer on supprime, donc perte des données
            ' ---------------------------------------------------------------------

            'Repertoire de Backup toujours terminé par un \
            p_RepertoireBackup = Add_SeparatorFinalRep(p_RepertoireBackup)

            ' ---------------------------------------------------------------------
            '  Traitement de la restauration du Backup de la Base de Données
            ' ---------------------------------------------------------------------
            'on détruit la base avant !

            str = "DROP DATABASE [" + Escape_Identifier(p_NomBase) + "]"
            .Add(str)

            'mise en place unilatérale puis restauration des données (avec replace)
            str = "USE MASTER RESTORE DATABASE [" + Escape_Identifier(p_NomBase) + "] " _
                + "FROM DISK = '" + Escape_Literal(p_RepertoireBackup + p_FichierBackup) + "' " _
                + "WITH REPLACE"

            ' USE MASTER is in the same string so the restore runs from master rather than from
            ' the database being replaced; WITH REPLACE lets the restore overwrite a database of
            ' that name.
            .Add(str)

        End With

    End Sub

    Public Shared Sub LoadScript_ListJob_Base(ByVal p_NomBase As String)
        Dim str As String

        al_ScriptTool = New ArrayList
        With al_ScriptTool

            ' The Agent job tables live in msdb, so the query has to run there.
            str = "Use msdb"

            .Add(str)

            str = "select name from dbo.sysjobs"

            .Add(str)

            ' Returns the session to the named database after the job list is read.
            str = "Use [" & Escape_Identifier(p_NomBase) & "]"

            .Add(str)

        End With

    End Sub

    Public Shared Sub LoadScript_GetJob_Base(ByVal p_NomBase As String, ByVal p_DayOfWeek As System.DayOfWeek)
        Dim str As String

        Dim JobName As String
        ' Uses the same name LoadScript_CreateJob_BackupBase gives for this database and day, so a
        ' created job can be found again; an empty result means no such job.
        JobName = Get_JobName(p_NomBase, p_DayOfWeek)

        al_ScriptTool = New ArrayList
        With al_ScriptTool

            str = "Use msdb"

            .Add(str)

            str = "select * from dbo.sysjobs where name = '" & Escape_Literal(JobName) & "'"

            .Add(str)

            str = "Use [" & Escape_Identifier(p_NomBase) & "]"

            .Add(str)

        End With

    End Sub

    Public Shared Sub LoadScript_CreateJob_BackupBase(ByVal p_NomBase As String, ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String, ByVal p_FichierRapport As String, ByVal p_DayOfWeek As System.DayOfWeek, ByVal p_Heure As Byte, ByVal p_Minute As Byte)
        Dim str As String, JobName As String, ScheduleName As String, StepName As String
        Dim Cmd_TSQL As String
        Dim freq_interval As Int16, colheure As String, SubPlanName As String

        'Repertoire de Backup toujours terminé par un \
        p_RepertoireBackup = Add_SeparatorFinalRep(p_RepertoireBackup)

        ' ---------------------------------------------------------------------
        '  Traitement de la création d'un JOB de backup
        ' ---------------------------------------------------------------------
        JobName = Get_JobName(p_NomBase, p_DayOfWeek)
        ' Day first, then base, e.g. "Monday_Compta"; used only as the job description.
        SubPlanName = p_DayOfWeek.ToString() + "_" + p_NomBase
        ScheduleName = "Schedule_" + JobName
        StepName = "Step_" + JobName

        al_ScriptTool = New ArrayList
        With al_ScriptTool

            str = "Use msdb"
            .Add(str)

            'Créer le Job
            str = "exec dbo.sp_add_job @job_name='" + Escape_Literal(JobName) + "', @description='" + Escape_Literal(SubPlanName) + "'"
            .Add(str)

            'Créer un Schedule
            freq_interval = Math.Round(2 ^ p_DayOfWeek)
            ' DayOfWeek counts Sunday as 0, so freq_interval above is the weekly day bitmask the
            ' Agent expects: Sunday 1, Monday 2, Saturday 64. Hour and minute become HHMMSS, e.g.
            ' 9 and 5 give "090500".
            colheure = p_Heure.ToString("00") + p_Minute.ToString("00") + "00"

            ' freq_type 8 is weekly and freq_recurrence_factor 1 repeats it every week, so the job
            ' runs once a week on the chosen day at colheure.
            str = "exec dbo.sp_add_jobschedule @job_name='" + Escape_Literal(JobName) + "', @name='" + Escape_Literal(ScheduleName) + "', @freq_type=8, @freq_interval=" & freq_interval & ", @freq_recurrence_factor=1, @active_start_time=" + colheure
            .Add(str)

            'Créer le Job-Step
            Cmd_TSQL = "Backup Database [" + Escape_Identifier(p_NomBase) + "] " _
                + "to DISK = '" + Escape_Literal(p_RepertoireBackup + p_FichierBackup) + "'"

            ' The backup command is escaped twice: a quote in the path becomes '' inside Cmd_TSQL
            ' and '''' in this script, so the Agent stores '' and the backup sees one quote. The
            ' report file goes in the backup directory.
            str = "exec dbo.sp_add_jobstep @job_name='" + Escape_Literal(JobName) + "', @step_name='" + Escape_Literal(StepName) + "', @command='" + Escape_Literal(Cmd_TSQL) + "', @output_file_name='" + Escape_Literal(p_RepertoireBackup + p_FichierRapport) + "'"
            .Add(str)

            'Affecter le Job au serveur
            str = "exec dbo.sp_add_jobserver @job_name='" + Escape_Literal(JobName) + "'"
            ' With only the job name, sp_add_jobserver attaches the job to the local server, which
            ' the Agent needs before running it.
            .Add(str)

            str = "Use [" + Escape_Identifier(p_NomBase) + "]"
            .Add(str)

        End With

    End Sub

    Public Shared Sub LoadScript_DeleteJob_BackupBase(ByVal p_NomBase As String, ByVal p_JobName As String)
        Dim str As String

        al_ScriptTool = New ArrayList
        With al_ScriptTool

            str = "Use msdb"

            .Add(str)

            'Delete le Job
            str = "exec msdb.dbo.sp_delete_job '" + Escape_Literal(p_JobName) + "'"

            ' p_JobName is used as given, e.g. a name returned by the job list or by Get_JobName;
            ' p_NomBase only sets the database to return to.
            .Add(str)

            str = "Use [" + Escape_Identifier(p_NomBase) + "]"

            .Add(str)

        End With

    End Sub

    Public Shared Sub LoadScript_ShrinkBase(ByVal p_NomBase As String)
        Dim str As String

        al_ScriptTool = New ArrayList
        With al_ScriptTool
            ' ---------------------------------------------------------------------
            '  Traitement de shrink de la base de données
            ' ---------------------------------------------------------------------

            str = "DBCC SHRINKDATABASE(N'" + Escape_Literal(p_NomBase) + "')"
            ' The name is passed as a Unicode string argument, not a bracketed name, so it is
            ' escaped as a literal.
            .Add(str)

        End With

    End Sub

#End Region


#Region "Manip générale Base et Tables"

    Public Shared Sub LoadScript_Reorganize_Or_rebuild_All_Indexes(ByVal p_NomBase As String)
        Dim str As String

        al_ScriptTool = New ArrayList
        With al_ScriptTool

            'appel sur une base donnée
            str = "USE [" & Escape_Identifier(p_NomBase) & "]"
            .Add(str)

            ' GO is a client-side batch separator rather than T-SQL, kept as its own entry to end
            ' the USE batch before the index script.
            str = "GO"
            .Add(str)

            'et on ordonne la reconstruction des index de la base concernée
            str = ReadFileInAssembly("Scripts.Rebuild_All_Indexes.sql")
            ' The embedded script is added as one entry; a missing resource raises an error from
            ' ReadFileInAssembly instead of adding nothing.
            .Add(str)


        End With

    End Sub

    Public Shared Function Get_JobName(ByVal p_NomBase As String, ByVal p_DayOfWeek As System.DayOfWeek) As String

        ' DayOfWeek.ToString gives the English day name, so base "Compta" and Monday give
        ' "Backup_Compta_Monday"; the result is not escaped here, so callers escape it where they
        ' embed it.
        Return "Backup_" + p_NomBase + "_" + p_DayOfWeek.ToString()

    End Function


    Public Shared Sub LoadScript_DropTempTable(p_TempTableName As String)
        Dim str As String

        al_ScriptTool = New ArrayList
        With al_ScriptTool

            ' The name is escaped two ways: as part of the N'' literal for OBJECT_ID and as a
            ' bracketed name in DROP TABLE. For "Work" the script checks tempdb.dbo.#Work and
            ' drops [#Work] only if it exists.
            str = String.Format("IF EXISTS (SELECT * FROM tempdb.dbo.sysobjects " + _
            "               WHERE ID = OBJECT_ID(N'tempdb.dbo.#{0}') " + _
            "                AND type in (N'U'))", Escape_Literal(p_TempTableName))

            str += String.Format(" DROP TABLE [#{0}]", Escape_Identifier(p_TempTableName))
            .Add(str)

        End With

    End Sub

    'Création d'une table ayant les colonnes et la clé primaire d'une DataTable
    Public Shared Sub LoadScript_CreateTable_FromDatatable(ByVal p_DataTable As DataTable, ByVal p_TableName As String, ByVal p_IgnoreDuplicateKeys As Boolean)
        Dim l_Colonnes As New List(Of String)

        al_ScriptTool = New ArrayList
        ' Columns keep their order and nullability: Id Int32 not null and Name String with
        ' MaxLength 50 give "[Id] INT NOT NULL, [Name] VARCHAR(50) NULL".
        For Each l_Colonne As DataColumn In p_DataTable.Columns
            l_Colonnes.Add("[" & Escape_Identifier(l_Colonne.ColumnName) & "] " & Get_SQLServer_DataType(l_Colonne) & If(l_Colonne.AllowDBNull, " NULL", " NOT NULL"))
        Next
        If p_DataTable.PrimaryKey.Length > 0 Then
            ' The key is added as a table constraint after the columns; with
            ' p_IgnoreDuplicateKeys, inserted rows with a duplicate key are discarded with a
            ' warning instead of failing the insert.
            l_Colonnes.Add("PRIMARY KEY (" & String.Join(", ", p_DataTable.PrimaryKey.Select(Function(c) "[" & Escape_Identifier(c.ColumnName) & "]")) & ")" _
                           & If(p_IgnoreDuplicateKeys, " WITH (IGNORE_DUP_KEY = ON)", ""))
        End If
        ' With key Id the example gives "CREATE TABLE [T] ([Id] INT NOT NULL, [Name] VARCHAR(50)
        ' NULL, PRIMARY KEY ([Id]))" as a single entry.
        al_ScriptTool.Add("CREATE TABLE [" & Escape_Identifier(p_TableName) & "] (" & String.Join(", ", l_Colonnes) & ")")

    End Sub

    Public Shared Function Get_SQLServer_DataType(ByVal p_DataColumn As DataColumn) As String
        ' No precision or scale is taken from the column, so -1 is passed and decimals always fall
        ' back to DECIMAL(38); a string column with MaxLength -1 gives VARCHAR(max).
        Return Get_SQLServer_DataType(p_DataColumn.DataType, p_DataColumn.MaxLength, -1, -1)
    End Function

    Public Shared Function Get_SQLServer_DataType(ByVal p_SystemType As System.Type, ByVal p_columnSize As Integer, ByVal p_numericPrecision As Integer, ByVal p_numericScale As Integer) As String

        Dim SS_TD As String

        Select Case p_SystemType.ToString()
            Case "System.Boolean" : SS_TD = "BIT"
            Case "System.Byte" : SS_TD = "TINYINT"
            Case "System.DateTime" : SS_TD = "DATETIME"
            Case "System.Decimal"
                ' Precision must be 1 to 38 and scale below it: 18 and 2 give DECIMAL(18,2), while
                ' 18 and 18 or any negative value give DECIMAL(38), i.e. scale 0.
                If p_numericPrecision > 0 AndAlso p_numericPrecision <= 38 AndAlso p_numericScale >= 0 AndAlso p_numericScale < p_numericPrecision Then
                    SS_TD = "DECIMAL(" & CStr(p_numericPrecision) & "," & CStr(p_numericScale) & ")"
                Else
                    SS_TD = "DECIMAL(" & CStr(38) & ")"
                End If
            Case "System.Double" : SS_TD = "FLOAT"
            Case "System.Single" : SS_TD = "REAL"
            Case "System.Guid" : SS_TD = "UNIQUEIDENTIFIER"
            Case "System.Int16" : SS_TD = "SMALLINT"
            Case "System.Int32" : SS_TD = "INT"
            Case "System.Int64" : SS_TD = "BIGINT"
            Case "System.Object" : SS_TD = "SQL_VARIANT"
            ' Sizes from 1 to 8000 are kept, e.g. 50 gives VARCHAR(50); 0, negative or above 8000
            ' give VARCHAR(max).
            Case "System.String" : SS_TD = "VARCHAR(" & If((p_columnSize < 1 OrElse p_columnSize > 8000), "max", p_columnSize.ToString()) & ")"

            Case Else
                ' Any other type, e.g. System.Byte[] or System.TimeSpan, stops script building
                ' with the type name in the message.
                Throw New Exception(p_SystemType.ToString() + " Type Undefined")
        End Select

        Return SS_TD
    End Function

    'Double le crochet fermant d'un nom placé entre [ ]
    Private Shared Function Escape_Identifier(p_name As String) As String
        If p_name Is Nothing Then Return p_name
        ' Only the closing bracket needs doubling inside [ ]: "a]b" becomes "a]]b". Nothing comes
        ' back unchanged.
        Return p_name.Replace("]", "]]")
    End Function

    'Double l'apostrophe d'une valeur placée entre ' '
    Private Shared Function Escape_Literal(p_value As String) As String
        If p_value Is Nothing Then Return p_value
        ' "O'Neil" becomes "O''Neil"; Nothing comes back unchanged.
        Return p_value.Replace("'", "''")
    End Function

    'Ajoute un caractere de fin de Repertoire "\" si non present
    Private Shared Function Add_SeparatorFinalRep(p_path As String) As String
        'Repertoire de Backup toujours terminé par un \
        If Not p_path.EndsWith("\") Then
            ' "D:\Bak" becomes "D:\Bak\" and "D:\Bak\" is left as is, so callers can append the
            ' file name directly; the path must not be Nothing.
            p_path += "\"
        End If
        Return p_path
    End Function

#End Region


    'used to read a script
    Private Shared Function ReadFileInAssembly(ByVal p_relativPath As String) As String

        Try
            ' The resource name is a fixed prefix, a dot, then the path with dots for folders, as
            ' in "Scripts.Rebuild_All_Indexes.sql". An unknown name gives Nothing here, and the
            ' StreamReader constructor then throws into the Catch.
            Dim s As System.IO.Stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Solbenor." + p_relativPath)
            Dim l_Sr As New System.IO.StreamReader(s)
            Return l_Sr.ReadToEnd

        Catch ex As Exception
            ' Err.Raise throws, so any failure surfaces as error vbObjectError + 513 naming the
            ' resource path and the original message; the Catch never falls through to the final
            ' Return.
            Err.Raise(vbObjectError + 513, "ReadFileInAssembly", "Req : " + p_relativPath + vbCrLf + ex.Message)
        End Try

        Return ""
    End Function


End Class
