''' <summary>
''' parametri in un file di testo: una riga key=value
''' </summary>
Public Class clsParTxt

    Protected _fileName As String
    Protected _lstItem As New Dictionary(Of String, String)

    ''' <summary>
    ''' legge il file; ogni riga si divide al primo "=" e le righe vuote si saltano
    ''' </summary>
    Public Sub ndLoad(ByVal fileName As String)
        _fileName = fileName
        _lstItem.Clear()
        For Each riga As String In IO.File.ReadAllLines(fileName, Text.Encoding.Default)
            If riga.Trim = "" Then Continue For
            Dim kv() As String = riga.Split(New Char() {"="c}, 2)
            _lstItem(kv(0)) = If(kv.Length > 1, kv(1), "")
        Next
    End Sub

    ''' <summary>
    ''' riscrive il file letto da ndLoad
    ''' </summary>
    Public Sub ndSave()
        Dim righe As New List(Of String)
        For Each kv As KeyValuePair(Of String, String) In _lstItem
            righe.Add(kv.Key & "=" & kv.Value)
        Next
        IO.File.WriteAllLines(_fileName, righe, Text.Encoding.Default)
    End Sub

    Public ReadOnly Property ndFileName() As String
        Get
            Return _fileName
        End Get
    End Property

    Public ReadOnly Property ndLstItem() As Dictionary(Of String, String)
        Get
            Return _lstItem
        End Get
    End Property

    ''' <summary>
    ''' valore del parametro, Nothing se manca
    ''' </summary>
    Default Public Property item(ByVal key As String) As String
        Get
            Return _lstItem.ndGet(key, Nothing)
        End Get
        Set(ByVal value As String)
            _lstItem.ndAddOrSet(key, value)
        End Set
    End Property

End Class

''' <summary>
''' parametri in un file Access
''' </summary>
Public Class clsParMdb

    Protected _fileName As String
    Protected _cnString As String

    Public Sub New(ByVal fileName As String)
        Me.New(fileName, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";Persist Security Info=True")
    End Sub

    Public Sub New(ByVal fileName As String, ByVal cnString As String)
        _fileName = fileName
        _cnString = cnString
    End Sub

End Class
