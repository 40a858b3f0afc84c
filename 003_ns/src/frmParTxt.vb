Imports System.Windows.Forms
Public Class frmParTxt

    ''' <summary>
    ''' oggetto da gestire con l'elenco dei parametri
    ''' </summary>
    ''' <remarks></remarks>
    Protected _ParTxt As clsParTxt
    ''' <summary>
    ''' il DataTable per visualizzare sulla griglia
    ''' </summary>
    ''' <remarks></remarks>
    Protected _dt As DataTable

    Public Sub New(ByVal txtPar As clsParTxt)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _ParTxt = txtPar
        mostraParametri()

    End Sub

    ''' <summary>
    ''' visualizza i parametri nella griglia
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mostraParametri()
        'aggiorno le label
        lblFile.Text = "Nome file: " & _ParTxt.ndFileName
        'genero la DatTable
        _dt = New DataTable
        _dt.Columns.Add("key", GetType(String))
        _dt.Columns.Add("value", GetType(String))
        'carico la tabella con le coppie key, value della colletion
        For Each entry As KeyValuePair(Of String, String) In _ParTxt.ndLstItem
            _dt.Rows.Add(entry.Key, entry.Value)
        Next

        dgv.AutoGenerateColumns = True
        ' Columns exist only once DataSource is set, so the Columns(0) and (1) settings must
        ' follow.
        dgv.DataSource = _dt
        'sistemo la griglia
        dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Fill weights 25 and 75 give the key column a quarter of the grid width.
        dgv.Columns(0).FillWeight = 25
        dgv.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgv.Columns(1).FillWeight = 75

    End Sub


    Private Sub btnSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalva.Click
        'SALVA!
        'prima svuoto la lista
        _ParTxt.ndLstItem.Clear()

        'e poi ricarico
        For Each oRow As DataGridViewRow In dgv.Rows
            ' The placeholder row for new entries holds no data and is skipped.
            If Not oRow.IsNewRow Then
                ' An empty cell saves as "", and a repeated key keeps the last value, as ndLoad does.
                _ParTxt.item(CStr(nvl(oRow.Cells("key").Value, ""))) = CStr(nvl(oRow.Cells("value").Value, ""))
            End If
        Next

        '...e salva!
        _ParTxt.ndSave()
        'aggiorna il campo save
        blnSave = False

    End Sub
    ''' <summary>
    ''' The unsaved flag is btnSalva.Enabled itself, so button and status text always change
    ''' together.
    ''' </summary>
    Private Property blnSave() As Boolean
        Get
            Return btnSalva.Enabled
        End Get
        Set(ByVal value As Boolean)
            If value Then
                btnSalva.Enabled = True
                lblStatus.Text = "ATTENZIONE: dati modificati ma non salvati"
            Else
                btnSalva.Enabled = False
                lblStatus.Text = ""
            End If
        End Set

    End Property


    Private Sub dgv_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellValueChanged
        'qualcosa e' stato modificato!
        blnSave = True

    End Sub

    ''' <summary>
    ''' Deleting a row raises no CellValueChanged, so it is flagged here.
    ''' </summary>
    Private Sub dgv_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgv.UserDeletedRow
        blnSave = True

    End Sub

    Private Sub frmTxtPar_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'se ci sono modifiche pendenti chiedi 
        If blnSave Then
            ' No is the default button, so Enter keeps the window open.
            If MsgBox("Uscire senza salvare?", vbYesNo + vbDefaultButton2, "Attenzione") = vbNo Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
