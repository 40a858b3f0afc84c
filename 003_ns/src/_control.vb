Public Module _control
    ''' <summary>
    ''' Risale la catena dei parent fino a raggiungere il form, o nothing se non trovato
    ''' </summary>
    ''' <param name="ctl">controllo di partenza</param>
    ''' <returns>form in cui è situato il controllo</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndParentForm(ByVal ctl As System.Windows.Forms.Control) As System.Windows.Forms.Form
        Do Until TypeOf ctl Is System.Windows.Forms.Form
            ctl = ctl.Parent
            If IsNothing(ctl) Then Return Nothing
        Loop
        Return ctl
    End Function
End Module
