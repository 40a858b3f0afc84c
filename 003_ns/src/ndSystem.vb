''' <summary>
''' Wraps Windows administration tasks in nested helper classes: credential checks and directory
''' queries against Active Directory, event log reading and filtering, performance counters, Windows
''' services, WMI free-space queries, local drive lookup and ping. Most lookups fetch a full list
''' first and then pick the first item whose name matches case-insensitively, throwing a plain
''' Exception when none does; overloads that take an already fetched list let callers skip a second
''' fetch. A machine name of "." stands for the local computer. clsEvents and clsWMI expose instance
''' methods, while the other classes are used through Shared members.
''' </summary>
Public Module ndSystem
    ''' <summary>
    ''' Chooses which domain ndGetDomain returns; any other value makes it throw.
    ''' </summary>
    Public Enum enDomainType
        user = 1
        computer = 2
    End Enum
    ''' <summary>
    ''' Language of the localized performance counter names; only italiano is mapped in
    ''' ndGetCounter_HardDiskFreeSpacePerc.
    ''' </summary>
    Public Enum enLanguage
        italiano = 1
        inglese = 2
    End Enum
    '*********************************************************************************************
    Public Class clsSystem
        '*********************************************************************************************
        Public Class clsActiveDirectory
            '***************************************************************
            Private Declare Auto Function LogonUser Lib "advapi32.dll" (
            ByVal lpszUsername As [String],
            ByVal lpszDomain As [String],
            ByVal lpszPassword As [String],
            ByVal dwLogonType As Integer,
            ByVal dwLogonProvider As Integer,
            ByRef phToken As IntPtr) As Boolean

            ''' <summary>
            ''' Releases the token that LogonUser returns, which ndCheckWindowsUser does right after
            ''' a successful logon.
            ''' </summary>
            Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean
            '***************************************************************
            Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0
            ''' <summary>
            ''' Values of the Win32 LogonUser logon type and provider; network logon validates the
            ''' credentials without starting an interactive session.
            ''' </summary>
            Private Const LOGON32_LOGON_NETWORK As Integer = 3
            '***************************************************************
            Public Shared Function ndGetAccount(ByVal sid As System.Security.Principal.SecurityIdentifier) As System.Security.Principal.NTAccount
                ' Translate throws IdentityNotMappedException when the SID cannot be resolved to
                ' an account name.
                Return sid.Translate(GetType(System.Security.Principal.NTAccount))
            End Function
            '***************************************************************
            ''' <summary>
            ''' Verifica che username, domain, pwd siano valide
            ''' </summary>
            Public Shared Function ndCheckWindowsUser(ByVal userName As String, ByVal domain As String, ByVal pwd As String) As Boolean
                Dim tok As IntPtr = IntPtr.Zero
                ' Only success matters: the token is closed at once, and a failure returns False
                ' without reading the Win32 error, so a wrong password, a locked account and an
                ' unknown domain all look the same.
                If LogonUser(userName, domain, pwd, LOGON32_LOGON_NETWORK, LOGON32_PROVIDER_DEFAULT, tok) Then
                    CloseHandle(tok)
                    Return True
                Else
                    Return False
                End If
            End Function
            ''' <summary>
            ''' Verifica che username, domain, pwd siano valide, consultando il dominio
            ''' </summary>
            Public Shared Function ndCheckWindowsUser(ByVal userName As String, ByVal domain As String, ByVal pwd As String, ByVal path As String) As Boolean
                Dim domainUserName As String = domain & "\" & userName
                Dim rit As Boolean
                Using entry As New DirectoryServices.DirectoryEntry(path, domainUserName, pwd)
                    Try
                        ' DirectoryEntry binds lazily; reading NativeObject forces the bind with
                        ' these credentials, so any exception, whether from bad credentials or an
                        ' unreachable path, becomes False.
                        Dim btest As Object = entry.NativeObject
                        rit = True
                    Catch ex As System.Exception
                        rit = False
                    End Try
                End Using
                Return rit
            End Function
            '***************************************************************
            Public Shared Function ndGetComputerList(ByVal domainName As String) As System.DirectoryServices.SearchResultCollection
                ' The returned SearchResultCollection is left for the caller to dispose;
                ' ndGetComputerNameList copies the names out instead.
                Dim entry As New DirectoryServices.DirectoryEntry("LDAP://" & domainName)
                Dim mySearcher As New DirectoryServices.DirectorySearcher(entry)
                mySearcher.Filter = "(objectClass=computer)"
                Return mySearcher.FindAll()
            End Function
            '***************************************************************
            Public Shared Function ndGetComputerNameList(ByVal domainName As String) As List(Of String)
                Dim rit As New List(Of String)
                ' Both objects and the result collection are disposed before returning, so only
                ' plain strings leave the method.
                Using entry As New DirectoryServices.DirectoryEntry("LDAP://" & domainName), mySearcher As New DirectoryServices.DirectorySearcher(entry)
                    mySearcher.Filter = "(objectClass=computer)"
                    Using lst As DirectoryServices.SearchResultCollection = mySearcher.FindAll()
                        For i As Integer = 0 To lst.Count - 1
                            ' Takes the first value of each result's multi-valued name attribute.
                            rit.Add(lst(i).Properties("name")(0))
                        Next
                    End Using
                End Using
                Return rit
            End Function
            Public Shared Function ndGetUserNameList(ByVal domainName As String) As List(Of String)
                Dim rit As New List(Of String)
                Using entry As New DirectoryServices.DirectoryEntry("LDAP://" & domainName), mySearcher As New DirectoryServices.DirectorySearcher(entry)
                    ' Same walk as ndGetComputerNameList, but with an objectClass=user filter.
                    mySearcher.Filter = "(objectClass=user)"
                    Using lst As DirectoryServices.SearchResultCollection = mySearcher.FindAll()
                        For i As Integer = 0 To lst.Count - 1
                            rit.Add(lst(i).Properties("name")(0))
                        Next
                    End Using
                End Using
                Return rit
            End Function
            '***************************************************************
            Public Shared Function ndGetDomain(ByVal en As enDomainType) As DirectoryServices.ActiveDirectory.Domain
                ' computer gives the domain the machine is joined to, and user gives the domain of
                ' the account the thread runs as.
                If en = enDomainType.computer Then
                    Return DirectoryServices.ActiveDirectory.Domain.GetComputerDomain()
                ElseIf en = enDomainType.user Then
                    Return DirectoryServices.ActiveDirectory.Domain.GetCurrentDomain()
                Else
                    Throw New System.Exception 'non dovrebbe accadere
                End If
            End Function
            Public Shared Function ndGetDomain(ByVal context As DirectoryServices.ActiveDirectory.DirectoryContext) As DirectoryServices.ActiveDirectory.Domain
                ' The context decides the target domain and the credentials; GetDomain throws if
                ' that domain cannot be reached.
                Return DirectoryServices.ActiveDirectory.Domain.GetDomain(context)
            End Function
            '***************************************************************
            Public Shared Function ndGetSid(ByVal domain As DirectoryServices.ActiveDirectory.Domain) As System.Security.Principal.SecurityIdentifier
                If IsNothing(domain) Then Return Nothing
                ' objectSid comes back as a byte array and is read from offset 0; a Nothing domain
                ' returns Nothing instead of throwing.
                Return New System.Security.Principal.SecurityIdentifier(domain.GetDirectoryEntry().Properties("objectSid").Value(), 0)
            End Function
            Public Shared Function ndGetSid(ByVal userOrGroup As String) As System.Security.Principal.SecurityIdentifier
                Dim acc As New System.Security.Principal.NTAccount(userOrGroup)
                ' Accepts forms such as "DOM\group" or a bare name; Translate throws
                ' IdentityNotMappedException when the name cannot be resolved.
                Return acc.Translate(GetType(System.Security.Principal.SecurityIdentifier))
            End Function
            '***************************************************************
        End Class
        '*********************************************************************************************
        Public Class clsEvents
            '*************************************************************************************
            Public Function ndGetEventLogs(Optional ByVal machineName As String = ".") As System.Diagnostics.EventLog()
                ' "." selects the parameterless overload for the local machine; any other value is
                ' sent as a remote machine name.
                If machineName = "." Then
                    Return System.Diagnostics.EventLog.GetEventLogs()
                Else
                    Return System.Diagnostics.EventLog.GetEventLogs(machineName)
                End If
            End Function
            Public Function ndGetEvents(ByVal eventLog As System.Diagnostics.EventLog) As System.Diagnostics.EventLogEntryCollection
                Return eventLog.Entries
            End Function
            Public Function ndGetEvents(ByVal eventLogName As String, Optional ByVal machineName As String = ".") As System.Diagnostics.EventLogEntryCollection
                ' Fetches every log on the machine, then returns the entries of the first one
                ' whose Log name matches ignoring case; no match throws with the name in the
                ' message.
                Dim arrEventLog As EventLog() = ndGetEventLogs(machineName)
                Dim curEventLog As EventLog
                For idx As Integer = 0 To arrEventLog.Length - 1
                    curEventLog = arrEventLog(idx)
                    If curEventLog.Log.Equals(eventLogName, System.StringComparison.OrdinalIgnoreCase) Then
                        Return curEventLog.Entries
                    End If
                Next
                Throw New System.Exception("Nome del log degli eventi " & eventLogName & " non trovato")
            End Function
            ''' <summary>
            ''' -1 for fltEntryType and the year-1000 default for fltTimeWritten act as "no filter",
            ''' because no EventLogEntryType has the value -1 and real entries are written later
            ''' than that date.
            ''' </summary>
            Public Function ndGetEvents(ByVal evLog As System.Diagnostics.EventLogEntryCollection, Optional ByVal fltEntryType As System.Diagnostics.EventLogEntryType = -1, Optional ByVal fltTimeWritten As Date = #1/1/1000#) As System.Collections.Generic.List(Of EventLogEntry)
                Dim rit As New System.Collections.Generic.List(Of EventLogEntry)

                ' Walks from the last index down, so the list comes out in the reverse of the
                ' collection's order.
                For idx As Integer = evLog.Count - 1 To 0 Step -1
                    ' The comparison is strict, so an entry written exactly at fltTimeWritten is
                    ' left out.
                    If evLog(idx).TimeWritten > fltTimeWritten Then
                        If fltEntryType = -1 OrElse evLog(idx).EntryType = fltEntryType Then
                            rit.Add(evLog(idx))
                        End If
                    End If
                Next
                Return rit
            End Function
            '*************************************************************************************
        End Class
        '*********************************************************************************************
        Public Class clsMonitor
            '#####################################################################################
            Public Shared Function ndGetCategories(Optional ByVal machineName As String = ".") As System.Diagnostics.PerformanceCounterCategory()
                ' Same local/remote split as ndGetEventLogs.
                If machineName = "." Then
                    Return System.Diagnostics.PerformanceCounterCategory.GetCategories()
                Else
                    Return System.Diagnostics.PerformanceCounterCategory.GetCategories(machineName)
                End If
            End Function

            ''' <summary>
            ''' Searches an already fetched category array, so repeated lookups can reuse one
            ''' ndGetCategories call; no match throws.
            ''' </summary>
            Public Shared Function ndGetCounters(ByVal categories() As System.Diagnostics.PerformanceCounterCategory, ByVal category As String) As System.Diagnostics.PerformanceCounter()
                Dim curCategory As System.Diagnostics.PerformanceCounterCategory
                For i As Integer = 0 To categories.Length - 1
                    curCategory = categories(i)
                    If curCategory.CategoryName.Equals(category, StringComparison.OrdinalIgnoreCase) Then
                        Return curCategory.GetCounters()
                    End If
                Next
                Throw New Exception("Category " & category & " non trovata nell'elenco")
            End Function

            Public Shared Function ndGetCounter(ByVal categoria As String, ByVal contatore As String, ByVal istanza As String, ByVal computer As String) As Single
                Using counter As System.Diagnostics.PerformanceCounter = New System.Diagnostics.PerformanceCounter(categoria, contatore, istanza, computer)
                    ' A single read on a newly created counter, which Using then disposes;
                    ' counters computed from two samples return 0 here, so this suits counters
                    ' whose value is one raw sample.
                    Return counter.NextValue
                End Using
            End Function

            Public Shared Function ndGetCounter_HardDiskFreeSpacePerc(ByVal computer As String, ByVal disco As String, ByVal lingua As enLanguage) As Single
                Select Case lingua
                    Case enLanguage.italiano
                        ' Category, counter and instance use the Italian localized names, and
                        ' disco is the instance, for example "C:"; every other language throws.
                        Return ndGetCounter("Disco Logico", "% Spazio disponibile", disco, computer)
                    Case Else
                        Throw New Exception("getHardDiskFreeSpacePerc non implementata per la lingua indicata")
                End Select
            End Function
            '#####################################################################################
        End Class
        '*********************************************************************************************
        Public Class clsServices
            '#####################################################################################
            Public Shared Function ndGetServices(Optional ByVal machineName As String = ".") As System.ServiceProcess.ServiceController()
                ' "." is passed straight to GetServices, which treats it as the local machine.
                Return System.ServiceProcess.ServiceController.GetServices(machineName)
            End Function
            '#####################################################################################
            Public Shared Function ndGetService(ByVal name As String, Optional ByVal machineName As String = ".") As System.ServiceProcess.ServiceController
                Dim lstService() As System.ServiceProcess.ServiceController = ndGetServices(machineName)
                ' Loads every service and then delegates, so each call queries the machine again.
                Return ndGetService(name, lstService)
            End Function
            Public Shared Function ndGetService(ByVal name As String, ByVal lstService() As System.ServiceProcess.ServiceController) As System.ServiceProcess.ServiceController
                Dim curService As System.ServiceProcess.ServiceController
                For i As Integer = 0 To lstService.Length - 1
                    curService = lstService(i)
                    ' Matches the short ServiceName, not the DisplayName, ignoring case.
                    If curService.ServiceName.Equals(name, StringComparison.OrdinalIgnoreCase) Then
                        Return curService
                    End If
                Next
                Throw New Exception("Servizio con nome " & name & " non trovato")
            End Function
            '#####################################################################################
        End Class
        '*********************************************************************************************
        Public Class clsWMI
            '#####################################################################################
            Public Function ndGet_HardDiskFreeSpace(ByVal computer As String, ByVal disco As String) As UInt64
                'Colleziono tutti i dischi/unità di rete
                Dim searcher As System.Management.ManagementObjectSearcher
                ' Escapes backslashes first and quotes second for the WQL string literal, so "a'b"
                ' becomes "a\'b"; in the other order the backslash added before the quote would be
                ' doubled again.
                Dim discoWql As String = Replace(Replace(disco, "\", "\\"), "'", "\'")
                ' Local queries use the default scope, while remote ones connect to
                ' \\computer\root\cimv2 with the current credentials.
                If computer = "." Then
                    searcher = New System.Management.ManagementObjectSearcher("select * from Win32_LogicalDisk where Caption='" & discoWql & "'")
                Else
                    Dim scope As New System.Management.ManagementScope("\\" & computer & "\root\cimv2")
                    Dim query As New System.Management.ObjectQuery("select * from Win32_LogicalDisk where Caption='" & discoWql & "'")
                    searcher = New System.Management.ManagementObjectSearcher(scope, query)
                End If
                Using retObjects As System.Management.ManagementObjectCollection.ManagementObjectEnumerator = searcher.Get().GetEnumerator()
                    Dim retObject As System.Management.ManagementBaseObject
                    While retObjects.MoveNext
                        retObject = retObjects.Current
                        ' Returns freeSpace in bytes for the first matching disk; with no match
                        ' the loop body never runs and the exception below is thrown.
                        Return retObject.Item("freeSpace")
                    End While
                End Using
                Throw New Exception("Lettura spazio libero sul disco " & disco & " appartenente al computer " & computer & " non riuscita; disco non trovato")
            End Function
            '#####################################################################################
        End Class
        '*********************************************************************************************
        Public Class clsMyComputer
            Public Shared Function ndGetDriveInfo(ByVal nome As String) As System.IO.DriveInfo
                ' DriveInfo.Name carries a trailing backslash, so nome must look like "C:\"; "C:"
                ' does not match.
                For Each curDrive As System.IO.DriveInfo In My.Computer.FileSystem.Drives
                    If curDrive.Name.Equals(nome, StringComparison.OrdinalIgnoreCase) Then
                        Return curDrive
                    End If
                Next
                Throw New Exception("Drive " & nome & " non trovato tra i drive del computer locale")
            End Function
        End Class
        '*********************************************************************************************
        Public Class clsNetwork
            Public Shared Function ndPing(ByVal host As String, Optional ByVal timeOut As Integer = -1, Optional ByVal buffer As Byte() = Nothing) As Boolean
                Dim rit As Boolean = False
                Dim pingReply As System.Net.NetworkInformation.PingReply
                Using ping As New System.Net.NetworkInformation.Ping
                    Try
                        ' With timeOut -1 and no buffer, Send uses its own defaults; a buffer is
                        ' sent only through the three-argument overload.
                        If timeOut = -1 AndAlso IsNothing(buffer) Then
                            pingReply = ping.Send(host)
                        ElseIf IsNothing(buffer) Then
                            pingReply = ping.Send(host, timeOut)
                        Else
                            pingReply = ping.Send(host, timeOut, buffer)
                        End If
                        ' Any status other than Success, and any exception such as one from an
                        ' unresolvable host, results in False.
                        If pingReply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                            rit = True
                        End If
                    Catch ex As Exception
                    End Try
                End Using
                Return rit
            End Function
        End Class
        '*********************************************************************************************
    End Class
End Module
