''' <summary>
''' Risposta del controllo aggiornamento software
''' </summary>
Public Class clsUpdateSoftware_base
    Public Enum enIsToUpdate
        Unknown = 0
        No = 1
        Yes = 2
    End Enum
End Class

Public Module nd_updateSoftware
    ''' <summary>
    ''' Controlla sul servizio di aggiornamento (endpoint dal file di configurazione del programma)
    ''' la versione del software e passa il lavoro al programma di aggiornamento
    ''' </summary>
    Public Class clsUpdateSoftware
        Inherits clsUpdateSoftware_base

        Private _software As String
        Private _pathUpdate As String
        Private _pathFileConfig As String
        Private _newVersion As Integer

        Public Sub New(ByVal software As String, ByVal pathUpdate As String, ByVal pathFileConfig As String)
            _software = software
            _pathUpdate = pathUpdate
            _pathFileConfig = pathFileConfig
        End Sub

        Public Function ndIsToUpdate(ByVal ver As Integer) As enIsToUpdate
            Try
                Using ws As New ndWebServiceUpdateSoapClient
                    _newVersion = ws.ndGetVersion(_software, Nothing)
                End Using
            Catch ex As Exception
                'servizio non raggiungibile
                Return enIsToUpdate.Unknown
            End Try
            If _newVersion > ver Then Return enIsToUpdate.Yes
            Return enIsToUpdate.No
        End Function

        ''' <summary>
        ''' Avvia il programma di aggiornamento e chiude il programma; l'aggiornamento lo riavvia con l'argomento ver[N]
        ''' </summary>
        Public Sub ndUpdate()
            Process.Start(_pathUpdate, """" & _software & """ """ & _pathFileConfig & """ " & _newVersion & " " & Process.GetCurrentProcess.Id)
            Environment.Exit(0)
        End Sub
    End Class
End Module
