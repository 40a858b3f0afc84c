Public Module _date
    ''' <summary>
    ''' Restituisce il numero di periodi di sovrapposizione
    ''' </summary>
    ''' <param name="dataInizio1">Inclusa</param>
    ''' <param name="dataFine1">Inclusa</param>
    ''' <param name="dataInizio2">Inclusa</param>
    ''' <param name="dataFine2">Inclusa</param>
    ''' <returns> 0 se nessuna sovrapposizione
    ''' positivo se positiva
    ''' </returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndOverlap(ByVal dataInizio1 As Date, ByVal dataFine1 As Date, ByVal dataInizio2 As Date, ByVal dataFine2 As Date, interval As Microsoft.VisualBasic.DateInterval) As Long
        If dataInizio1 > dataFine1 OrElse dataInizio2 > dataFine2 Then Throw New Exception("La data di inizio deve essere minore/uguale alla data di fine")

        If dataFine1 < dataInizio2 OrElse dataInizio1 > dataFine2 Then Return 0
        If dataInizio1 >= dataInizio2 AndAlso dataFine1 <= dataFine2 Then Return DateDiff(interval, dataInizio1, dataFine1) + 1
        If dataInizio1 <= dataInizio2 AndAlso dataFine1 >= dataFine2 Then Return DateDiff(interval, dataInizio2, dataFine2) + 1
        If dataInizio1 < dataInizio2 Then Return DateDiff(interval, dataInizio2, dataFine1) + 1
        Return DateDiff(interval, dataInizio1, dataFine2) + 1
    End Function
End Module
