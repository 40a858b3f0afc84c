Public Class frmAziende
    ''' <summary>
    ''' id delle aziende scelte dall'utente
    ''' </summary>
    Public lstIdAziende As New List(Of Long)
    Private _dtAziende As DataTable

    Public Sub New(ByVal dtAziende As DataTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _dtAziende = dtAziende
        For Each dr As DataRow In _dtAziende.Rows
            clbAziende.Items.Add(String.Join(" - ", dr.ItemArray))
        Next
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        For Each i As Integer In clbAziende.CheckedIndices
            lstIdAziende.Add(CLng(_dtAziende.Rows(i)("id")))
        Next
        Me.Close()
    End Sub
End Class
