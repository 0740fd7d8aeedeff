Partial Class VSUniteTextBox
    Inherits System.Windows.Forms.UserControl

#Region "CODE GENERE PAR LE CONCEPTEUR (NE PAS MODIFIER)"

    'Libère les ressources utilisées par le controle
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            Try
                ColorMng.Dispose()
            Catch
            End Try
            If _DataBindings IsNot Nothing Then
                Try
                    Select Case _BoxDataType
                        Case eUniteBoxDataType.Integer
                            RemoveHandler _DataBindings.Format, AddressOf f_BindingFormat_Integer
                            RemoveHandler _DataBindings.Parse, AddressOf f_BindingParse_Integer
                        Case eUniteBoxDataType.Decimal
                            RemoveHandler _DataBindings.Format, AddressOf f_BindingFormat_Decimal
                            RemoveHandler _DataBindings.Parse, AddressOf f_BindingParse_Decimal
                        Case eUniteBoxDataType.Duree
                            RemoveHandler _DataBindings.Format, AddressOf f_BindingFormat_Duree
                            RemoveHandler _DataBindings.Parse, AddressOf f_BindingParse_Decimal
                        Case Else
                            RemoveHandler _DataBindings.Format, AddressOf f_BindingFormat_String
                            RemoveHandler _DataBindings.Parse, AddressOf f_BindingParse_String
                    End Select
                Catch
                End Try
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        'Il s'agit du controle du composant de saisie géré par le control
        Me.InnerTextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'InnerTextBox
        '
        Me.InnerTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InnerTextBox.Font = New System.Drawing.Font(StringTable.GetString(34982), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InnerTextBox.Location = New System.Drawing.Point(96, 8)
        Me.InnerTextBox.Name = StringTable.GetString(35024)
        Me.InnerTextBox.Size = New System.Drawing.Size(200, 20)
        Me.InnerTextBox.TabIndex = 0
        Me.Controls.Add(Me.InnerTextBox)
        '
        'VSUniteTextBox
        '
        Me.Name = StringTable.GetString(34993)
        Me.Size = New System.Drawing.Size(393, 40)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents InnerTextBox As System.Windows.Forms.TextBox          'controle zone de saisie
    Private WithEvents CheckBox1 As System.Windows.Forms.CheckBox           'Controle assurant la gestion du controle de la checkbox

#End Region
End Class
