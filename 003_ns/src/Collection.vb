#Region "Dictionary & ICollection"
Public Module _dictionary
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ndAddOrSet(Of T1, T2)(ByVal lst As Dictionary(Of T1, T2), ByVal key As T1, ByVal value As T2)
        ' Overwrites an existing key's value instead of throwing, as Dictionary.Add would on a
        ' duplicate.
        If lst.ContainsKey(key) Then
            lst.Item(key) = value
        Else
            lst.Add(key, value)
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndGet(Of T1, T2)(ByVal lst As Dictionary(Of T1, T2), ByVal key As T1, ByVal defaultValue As T2) As T2
        Dim rit As T2
        ' Single lookup; a missing key returns defaultValue and leaves the dictionary unchanged.
        If lst.TryGetValue(key, rit) Then
            Return rit
        Else
            Return defaultValue
        End If
    End Function
End Module
#End Region
#Region "IEnumerable"
Public Module _IEnumerable
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndContains(ByVal lst As System.Collections.Generic.IEnumerable(Of String), ByVal stringaDaCercare As String, Optional ByVal blnIgnoreCase As Boolean = True) As Boolean
        If IsNothing(lst) Then Return False

        ' Ordinal comparison, ignoring case by default; a Nothing list gives False, but
        ' stringaDaCercare must not be Nothing, since Equals is called on it.
        Dim cmp As StringComparison = If(blnIgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        For Each cur As String In lst
            If stringaDaCercare.Equals(cur, cmp) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Converte la lista con separatore ","
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndToString(Of T)(ByVal lst As System.Collections.Generic.IEnumerable(Of T)) As String
        Return ndToString(Of T)(lst, "(", ")", ",")
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndToString(Of T)(ByVal lst As System.Collections.Generic.IEnumerable(Of T), _
                ByVal strInizio As String, ByVal strFine As String, ByVal strSeparatore As String) As String
        ' Nothing or an empty sequence gives "" rather than the bare delimiters; {1,2,3} with the
        ' defaults gives "(1,2,3)".
        If IsNothing(lst) OrElse lst.Count = 0 Then Return ""
        Dim sb As New Text.StringBuilder(strInizio, 1000)
        sb.Append(lst.ElementAtOrDefault(0).ToString)
        ' ElementAtOrDefault indexes an IList directly but walks any other sequence from the start
        ' on each call; a Nothing element throws on ToString.
        For i As Integer = 1 To lst.Count - 1
            sb.Append(strSeparatore & lst.ElementAtOrDefault(i).ToString)
        Next i
        sb.Append(strFine)
        Return sb.ToString
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndToAutoCompleteStringCollection(ByVal l As System.Collections.Generic.IEnumerable(Of String)) As System.Windows.Forms.AutoCompleteStringCollection
        Dim rit As New System.Windows.Forms.AutoCompleteStringCollection
        ' Copies the strings at call time; later changes to l are not reflected.
        rit.AddRange(l.ToArray)
        Return rit
    End Function
End Module
Friend Module _IEquatable
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndContains(Of T As IEquatable(Of T))(ByVal list As IEnumerable(Of T), ByVal valoreDaCercare As T) As Boolean
        If IsNothing(list) Then Return False
        For Each cur As T In list
            ' Equals is called on each element, so a Nothing element of a reference type throws; a
            ' Nothing list returns False.
            If cur.Equals(valoreDaCercare) Then Return True
        Next
        Return False
    End Function
End Module
#End Region
