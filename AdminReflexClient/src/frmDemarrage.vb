''' <summary>
''' On load, fills the Version and Build labels by using their designer text as format strings
''' containing the version numbers' placeholders.
''' </summary>
Public NotInheritable Class frmDemarrage

    Private Sub frmDemarrage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Version.Text = String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Resources.Revision)
        Build.Text = String.Format(Build.Text, My.Application.Info.Version.Build)
    End Sub
End Class
