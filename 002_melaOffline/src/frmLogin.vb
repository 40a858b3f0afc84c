Imports ns
Public Class frmLogin
    ''' <summary>
    ''' esito del login
    ''' </summary>
    Public Class clsRis
        Public autorizzato As Boolean = False
        Public drUser As DataRow
    End Class

    Public ris As New clsRis
    Private _cfg As clsParTxt
    Private _dtUsers As DataTable

    Public Sub New(ByVal cfg As clsParTxt, ByVal dtUsers As DataTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _cfg = cfg
        _dtUsers = dtUsers
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        'cerca l'utente nella tabella users del server
        For Each dr As DataRow In _dtUsers.Rows
            If txtUser.Text.Equals(CStr(dr("userName")), StringComparison.OrdinalIgnoreCase) AndAlso txtPassword.Text = CStr(dr("password")) Then
                ris.autorizzato = True
                ris.drUser = dr
                Exit For
            End If
        Next
        Me.Close()
    End Sub
End Class
