Public Module ndGen

    ''' <summary>
    ''' confronto di stringhe senza maiuscole/minuscole, per le chiavi dei dizionari
    ''' </summary>
    Public Class clsCaseInsensitiveEqualityComparer
        Implements IEqualityComparer(Of String)

        Public Overloads Function Equals(ByVal x As String, ByVal y As String) As Boolean Implements IEqualityComparer(Of String).Equals
            Return String.Equals(x, y, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
            Return StringComparer.OrdinalIgnoreCase.GetHashCode(obj)
        End Function
    End Class

    ''' <summary>
    ''' defaultValue se value è Nothing o DBNull
    ''' </summary>
    Public Function nvl(ByVal value As Object, ByVal defaultValue As Object) As Object
        If IsNothing(value) OrElse IsDBNull(value) Then Return defaultValue
        Return value
    End Function

End Module

Public Module _string
    ''' <summary>
    ''' vero se str è nella lista (maiuscole/minuscole ignorate)
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndIsInList(ByVal str As String, ByVal lst() As String) As Boolean
        Return _IEnumerable.ndContains(lst, str)
    End Function
End Module

Public Module _object
    ''' <summary>
    ''' blnByRef: solo se è lo stesso oggetto; altrimenti per valore, gli array elemento per elemento
    ''' </summary>
    Public Function ndIsEqual(ByVal o1 As Object, ByVal o2 As Object, ByVal blnByRef As Boolean) As Boolean
        If blnByRef OrElse IsNothing(o1) OrElse IsNothing(o2) Then Return o1 Is o2
        If TypeOf o1 Is Array AndAlso TypeOf o2 Is Array Then
            Dim a1 As Array = o1, a2 As Array = o2
            If a1.Length <> a2.Length Then Return False
            For i As Integer = 0 To a1.Length - 1
                If Not ndIsEqual(a1.GetValue(i), a2.GetValue(i), False) Then Return False
            Next
            Return True
        End If
        Return o1.Equals(o2)
    End Function
End Module

Public Module ndIO
    ''' <summary>
    ''' SHA1 del contenuto del file
    ''' </summary>
    Public Function ndHashSHA1(ByVal path As String) As Byte()
        Return _byteArray.ndHashSHA1(IO.File.ReadAllBytes(path))
    End Function

    ''' <summary>
    ''' scrive (sovrascrive) il file; blnCreaCartella crea prima la cartella mancante
    ''' </summary>
    Public Sub ndWriteFile(ByVal path As String, ByVal dati() As Byte, ByVal blnCreaCartella As Boolean)
        If blnCreaCartella Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)))
        IO.File.WriteAllBytes(path, dati)
    End Sub
End Module
