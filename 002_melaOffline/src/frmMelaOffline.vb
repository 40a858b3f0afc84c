Imports ns
Imports ns.ndDb
Public Class frmMelaOffline
    ''' <summary>
    ''' Configuration loaded from "_config.txt" in tmr_Tick; it supplies the database connection,
    ''' the paths, the web service URL and the "ver" and "versione" keys, and is saved back when
    ''' either of those two keys changes.
    ''' </summary>
    Dim cfg As clsParTxt
    ''' <summary>
    ''' Local SQL Server database, built in tmr_Tick from the config keys istanza, database, user
    ''' and pwd; every table created, filled, dropped or read in this form lives here.
    ''' </summary>
    Dim db As clsDbSql
    ''' <summary>
    ''' Set only inside login(), so every method that calls ws must run after a successful login
    ''' within the same button click.
    ''' </summary>
    Dim ws As ndWsMela
    Dim user As String = ""
    Dim pwd As String = ""
    ''' <summary>
    ''' Stays -1 until login() copies the "id" column of the authorised user row; it is then sent to
    ''' the server to list and lock companies and written into each aziendeOffLine row.
    ''' </summary>
    Dim id_users As Long = -1 'nel caso di offline serve solo se  user name e password non corrispondono
    ''' <summary>
    ''' 0 shows only the download button, 1 means local data exists and shows the launch and send
    ''' buttons, and -1 hides all three while an operation runs.
    ''' </summary>
    Dim stato As Integer = 0
    Dim up As nd_updateSoftware.clsUpdateSoftware
    ''' <summary>
    ''' Written by the background update thread; ndSoftwareAggiornato reads it only after Join, so
    ''' it always sees the finished result.
    ''' </summary>
    Dim isToUpdate As clsUpdateSoftware_base.enIsToUpdate
    Dim tUpdate As Threading.Thread

    Private Sub frmMelaOffline_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Load only arms the timer, so the form is shown before the startup work in the first tick
        ' runs.
        tmr.Enabled = True
    End Sub

    Private Sub tmr_Tick(sender As System.Object, e As System.EventArgs) Handles tmr.Tick
        ' Disabled first so the startup work runs exactly once.
        tmr.Enabled = False
        cfg = New clsParTxt
        cfg.ndLoad("_config.txt")

        Dim args() As String = System.Environment.GetCommandLineArgs()
        ' A first argument such as "ver12" stores 12 under "ver" and saves it before the update
        ' thread reads that key; text after "ver" that is not an integer makes CInt throw.
        If args.Length > 1 AndAlso Mid(args(1), 1, 3) = "ver" Then
            Dim ver As Integer = CInt(Mid(args(1), 4))
            cfg("ver") = ver
            cfg.ndSave()
        End If

        ' === aggiorna il software
        tUpdate = New Threading.Thread(AddressOf ndIsToUpdate)
        tUpdate.IsBackground = True 'se l'utente chiude il programma, la thread si chiude
        ' Started before the database is opened, so the update check runs in parallel with the
        ' rest of startup.
        tUpdate.Start()


        ' From here on any unhandled exception, on any thread, shows its text and ends the
        ' program.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf threadException

        'inizializza db
        db = New clsDbSql(cfg("istanza"), cfg("database"), cfg("user"), cfg("pwd"), 10, 10)

        'setta stato in modo che visualizzi i bottoni giusti
        If db.ndExeScalar("select count(*) from INFORMATION_SCHEMA.TABLES where table_name='aziendeOffLine'") = 1 Then
            ' Existence is checked first so the count never runs against a missing table; stato
            ' stays 0 when the table is missing or empty.
            If db.ndExeScalar("select count(*) from aziendeOffline") > 0 Then
                stato = 1
            End If
        End If

        ndShowButton()
    End Sub

    Private Sub threadException(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        MsgBox(e.ExceptionObject.ToString)
        Application.Exit()
    End Sub

    Private Sub ndIsToUpdate()
        '...path legacy aggiorna software
        Dim pathUpdate As String
        Dim pathFileConfig As String
        pathUpdate = System.IO.Path.Combine(Application.StartupPath, "update.exe")
        pathFileConfig = System.IO.Path.Combine(Application.StartupPath, "melaOffline.exe")
        up = New nd_updateSoftware.clsUpdateSoftware("melaOffline", pathUpdate, pathFileConfig)

        'funzione per far partire l'aggiora software
        Dim ver As Integer = 0
        'Aggiunta verifica esistenza chiave ver. La rimozione della riga che segue
        'provocava un'eccezione bloccante se il programma veniva eseguito con la chiave
        '"ver" non presente all'interno del file di configurazione.
        If cfg.ndLstItem.ContainsKey("ver") Then ver = cfg.item("ver")

        isToUpdate = up.ndIsToUpdate(ver)
    End Sub


    Private Sub ndShowButton()
        ' Any value other than 0, 1 or -1 leaves the buttons as they are.
        If stato = 0 Then
            btnScarico.Visible = True
            btnMela.Visible = False
            btnInviaDati.Visible = False
        ElseIf stato = 1 Then
            btnScarico.Visible = False
            btnMela.Visible = True
            btnInviaDati.Visible = True
        ElseIf stato = -1 Then
            btnScarico.Visible = False
            btnMela.Visible = False
            btnInviaDati.Visible = False
        End If
    End Sub

    Private Sub btnMela_Click(sender As System.Object, e As System.EventArgs) Handles btnMela.Click

        Try
            '  controllo servizio
            Dim sc As New ServiceProcess.ServiceController("Mela")
            ' After a start request the loop polls every 200 ms for at most 100 rounds, about 20
            ' seconds, and the client is launched even if the service never reaches Running.
            If sc.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                sc.Start()
            End If
            Dim n As Integer = 0
            While sc.Status <> ServiceProcess.ServiceControllerStatus.Running And n < 100
                System.Threading.Thread.Sleep(200) 'timeout
                sc.Refresh()
                n += 1
            End While


            'param path
            Dim pathM As String = IO.Path.Combine(cfg.item("melaOfflinePath"), "client\MELA.exe")
            ' The client receives the two literal quoted arguments shown, and the form closes
            ' right after the launch.
            Diagnostics.Process.Start(pathM, """userName"" ""password""")
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Errore")
            Application.Exit()
        End Try
    End Sub


    ''' <summary>
    ''' The server returns a serialized dictionary of relative path to SHA-1 hash; each listed file
    ''' that is missing locally, or whose hash differs, is downloaded and overwritten under
    ''' melaOfflinePath\server.
    ''' </summary>
    Private Sub ndFileSync(ByVal ws As ndWsMela)

        Dim lstFiles As Dictionary(Of String, Object) = _byteArray.ndDeserialize(ws.ndGetFilesHash(Nothing))
        Dim path As String = IO.Path.Combine(cfg.item("melaOfflinePath"), "server")

        For i As Integer = 0 To lstFiles.Count - 1
            Dim add As Boolean = False
            ' Keys(i) and Values(i) are read by position, so the file name and its hash come from
            ' the same dictionary entry.
            Dim pathFile As String = IO.Path.Combine(path, lstFiles.Keys(i))
            ndSetMessage("Sto aggiornando il file " & i + 1 & " di " & lstFiles.Count & ": " & lstFiles.Keys(i))
            ' Entries that resolve outside the server folder, e.g. "..\x.exe", are skipped without
            ' download.
            If Not ndIsInsideFolder(path, pathFile) Then Continue For
            If Not IO.File.Exists(pathFile) Then
                add = True
            ElseIf Not _byteArray.ndIsEqual(ndIO.ndHashSHA1(pathFile), lstFiles.Values(i)) Then
                add = True
            End If

            If add Then
                Dim d As Byte() = ws.ndGetFile(lstFiles.Keys(i), New Byte() {})
                ndIO.ndWriteFile(pathFile, d, True)
            End If
        Next

    End Sub

    Private Function ndIsInsideFolder(ByVal baseFolder As String, ByVal pathFile As String) As Boolean
        ' A separator is appended so a sibling folder sharing the prefix fails: with base
        ' C:\m\server, C:\m\server2\a does not start with "C:\m\server\". The comparison ignores
        ' case.
        Dim fullBase As String = IO.Path.GetFullPath(baseFolder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim fullPath As String = IO.Path.GetFullPath(pathFile)
        Return fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function
    Private Sub btnScarico_Click(sender As System.Object, e As System.EventArgs) Handles btnScarico.Click
        Try
            ' The order matters: update check first, then login, which sets ws and id_users, and
            ' only then are the buttons hidden.
            If Not ndSoftwareAggiornato() Then Exit Sub

            If Not login() Then Exit Sub

            stato = -1 'operazione non permessa
            ndShowButton()

            'serve per far funzionare la cartella server senza doverlo prepare nuovamente
            Dim sc As ServiceProcess.ServiceController = Nothing
            ' sc stays Nothing unless ndSyncVersion stopped the service for a file update; in that
            ' case it is restarted at the end, both on success and on a failed lock.
            ndSyncVersion(sc)

            ' Every local table is dropped before the new download is built.
            ndEmptyDb()



            'recupera lstidAziende
            Dim lstIdAziende As List(Of Long) = ndSelectAziende()

            'prepara db step 1
            ndPrepareDb1(lstIdAziende)

            ' Views are rebuilt only after the tables they select from exist.
            ndRefreshView()

            'lock
            Dim dateDownload As String = ws.ndLockLstAziende(id_users, My.Computer.Name, lstIdAziende.ToArray) 'sarebbe bello che se una tabella non va, torni tutto indietro
            ' An empty result means the server did not lock the companies; the buttons return to
            ' the download state.
            If dateDownload = "" Then
                ndSetMessage("Scarico dati terminato con errore; riprovare più tardi")
                stato = 0
                ndShowButton()
                If Not IsNothing(sc) Then sc.Start()
                Exit Sub
            End If

            Dim dataDownload As Date
            ' If the text does not match the format, dataDownload keeps its default Date value.
            Date.TryParseExact(dateDownload, "yyyyMMddHHmmss", Nothing, Globalization.DateTimeStyles.None, dataDownload)

            'prepara db step 2
            ndPrepareDb2(lstIdAziende, dataDownload)

            MsgBox("Scarico riuscito", MsgBoxStyle.OkOnly, "Fine operazione")

            stato = 1
            ndShowButton()

            'chiude servicecontroller
            If Not IsNothing(sc) Then sc.Start()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Errore")
            Application.Exit()
        End Try
    End Sub

    Private Sub ndSyncVersion(ByRef sc As ServiceProcess.ServiceController)
        Dim versionWs As String = ws.ndGetVersion(Nothing)
        ' The new version is saved only after ndFileSync returns, so a sync that fails part way is
        ' repeated on the next download.
        If versionWs <> cfg.item("versione") Then
            'server
            ndSetMessage("Preparazione aggiornamento software MELA")
            'il servicecontroller da problemi con più quindi lo facciamo a mano
            'stop service
            Dim lstServices() As ServiceProcess.ServiceController = ServiceProcess.ServiceController.GetServices()
            For i As Integer = 0 To lstServices.Length - 1
                ' The service list is searched first so a controller is built only when the
                ' service is installed; if it is not, sc stays Nothing.
                If lstServices(i).ServiceName.Equals("Mela", StringComparison.OrdinalIgnoreCase) Then
                    sc = New ServiceProcess.ServiceController("Mela")
                    If sc.Status <> ServiceProcess.ServiceControllerStatus.Stopped Then
                        sc.Stop()
                        ' WaitForStatus throws a TimeoutException after 20 seconds, which ends in
                        ' the click handler's catch.
                        sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
                    End If
                End If
            Next

            'file
            ndFileSync(ws)
            cfg.item("versione") = versionWs
            cfg.ndSave()
            ndSetMessage("Aggiornamento terminato con successo")
        End If
    End Sub
    Private Sub ndEmptyDb()
        'svuta db
        db.ndInfo.ndLoadTablesInfo()
        For Each tab As clsDbSql.clsInfoTableSql In db.ndInfo.ndTables
            ndSetMessage("Eliminazione tabella " & tab.ndName)
            db.ndExeNonQuery("drop table [" & tab.ndName & "]")
        Next
        db.ndInfo.ndLoadTablesInfo()

        'cancella doc
        Try
            ' This table lives in another database; any error, e.g. the table not existing, is
            ' ignored.
            db.ndExeNonQuery("drop table MELA_DOC.dbo._doc")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ndRefreshView()
        'cancella tutte le viste
        Dim lstNomeVista() As String = ws.ndGetCreateViewsScript
        ' Number of name/statement pairs, used as the maximum number of passes below.
        Dim cnt As Integer = lstNomeVista.Length / 2
        Dim toRepeat As Boolean = True
        Dim lstCreated As New List(Of String)
        ' Each view is dropped; errors such as a view that does not exist are ignored.
        For i As Integer = 0 To lstNomeVista.Length - 1 Step 2
            Try
                db.ndExeNonQuery("drop view[" & lstNomeVista(i) & "]")
            Catch ex As Exception
            End Try
        Next

        'repeat
        Using cn As SqlClient.SqlConnection = db.ndOpenCn 'repeat

            ' A view can depend on one not yet created, so each pass retries only the failures.
            ' Example: if A uses B and A is listed first, pass 1 fails A and creates B, pass 2
            ' creates A, and the loop ends.
            While cnt > 0 And toRepeat
                toRepeat = False
                For i As Integer = 0 To lstNomeVista.Length - 1 Step 2
                    If Not lstCreated.Contains(lstNomeVista(i)) Then
                        ndSetMessage("Aggiornamento vista " & lstNomeVista(i))
                        Try
                            db.ndExeNonQuery(lstNomeVista(i + 1))
                            lstCreated.Add(lstNomeVista(i))
                        Catch ex As Exception
                            toRepeat = True
                        End Try
                    End If
                Next
                cnt -= 1
            End While
        End Using

        ' Any view still missing after the passes ends the download through the click handler's
        ' catch.
        If lstCreated.Count <> lstNomeVista.Length / 2 Then Throw New Exception("Non è stato possibile creare tutte le viste")
    End Sub

    ''' <summary>
    ''' Two phases: offLineQuery, which lists each table, its order and its download query, is
    ''' created and filled first; then all listed tables are created in one transaction and filled
    ''' one by one.
    ''' </summary>
    Private Sub ndPrepareDb1(ByVal lstIdAziende As List(Of Long))
        'crea tabella fake offLineQuery
        Using cn As SqlClient.SqlConnection = db.ndOpenCn
            Dim t As SqlClient.SqlTransaction = cn.BeginTransaction(IsolationLevel.Serializable)

            ndCreateTable(t, "offLineQuery")

            t.Commit()
        End Using
        ' Reloaded so ndSyncTable can find the insert command for offLineQuery through db.ndItem.
        db.ndInfo.ndLoadTablesInfo()

        'scarica tutta la tabella
        ndSyncTable("offLineQuery")

        Dim dt As DataTable = db.ndExeDT("select * from offLineQuery order by ordine")

        'crea tutte le tabelle
        Using cn As SqlClient.SqlConnection = db.ndOpenCn
            Dim t As SqlClient.SqlTransaction = cn.BeginTransaction(IsolationLevel.Serializable)
            For Each dr As DataRow In dt.Rows
                ' All tables are created in one serializable transaction, so a failure before
                ' Commit leaves none of them.
                ndCreateTable(t, dr("tabella"))
            Next
            t.Commit()
            db.ndInfo.ndLoadTablesInfo()
        End Using


        'scarica tutti i dati
        For Each dr As DataRow In dt.Rows
            Dim sql As String = dr("queryDownload")
            ' The placeholder is replaced with the selected company ids as text produced by the
            ' helper.
            sql = sql.Replace("$lstIdAziende$", _IEnumerable.ndToString(lstIdAziende))

            ' Each table is filled in its own transaction, which also sets its flgSync flag.
            ndSyncTable(dr("tabella"), sql)
        Next
    End Sub


    ''' <summary>
    ''' Reserves a block of 10,000,000 ids from the server. Example: with firstId=500 and three
    ''' companies, the rows get ids 500, 501 and 502, and _id is set to id=503 and
    ''' idMaxUsable=500+10000000-1=10000499.
    ''' </summary>
    Private Sub ndPrepareDb2(ByVal lstIdAziende As List(Of Long), ByVal dateDownload As Date)

        Dim firstId As Long
        Dim idIncr As Integer = 10000000

        'utilizzo cmd con transazioni online
        Dim cmd As SqlClient.SqlCommand = Nothing

        'lock id
        firstId = ws.ndNewId(idIncr)
        'esegui insert 
        Using cn As SqlClient.SqlConnection = db.ndOpenCn
            ' The company inserts and the _id update commit together or not at all.
            Dim t As SqlClient.SqlTransaction = cn.BeginTransaction
            cmd = New SqlClient.SqlCommand("", t.Connection, t)

            cmd.Parameters.Add("@dateDownload", SqlDbType.DateTime).Value = dateDownload
            cmd.Parameters.Add("@pcDownload", SqlDbType.VarChar).Value = My.Computer.Name

            For idx As Integer = 0 To lstIdAziende.Count - 1
                Dim id_aziende As Long = lstIdAziende(idx)
                cmd.CommandText = "Insert Into aziendeOffLine (id,id_Aziende,id_Users,dateDownload,pcDownload) " & _
                                           "Values (" & firstId + idx & "," & id_aziende & "," & id_users & ",@dateDownload,@pcDownload)"
                cmd.ndExeNonQuery()
            Next
            t.ndExeNonQuery("Update _id Set id=" & firstId + lstIdAziende.Count & ",idMaxUsable=" & firstId + idIncr - 1)
            t.Commit()
        End Using
    End Sub

    Private Function ndSelectAziende() As List(Of Long)
        Dim dtAziende As DataTable = ws.ndGetLstAziende(id_users)
        ' The dialog is modal; the result is whatever list the dialog has left in lstIdAziende.
        Dim frm As New frmAziende(dtAziende)
        frm.ShowDialog()
        Return frm.lstIdAziende
    End Function

    ''' <summary>
    ''' The document table is created with fixed DDL in its own database; every other table's script
    ''' pieces come from the server, are joined with ";" and run as one batch in transaction t.
    ''' </summary>
    Private Sub ndCreateTable(ByVal t As SqlClient.SqlTransaction, ByVal tableName As String)
        ndSetMessage("Creazione tabella: " & tableName)

        If tableName.Equals("MELA_DOC.dbo._doc", StringComparison.OrdinalIgnoreCase) Then
            t.ndExeNonQuery("CREATE TABLE [MELA_DOC].[dbo].[_doc]([id] [bigint] NOT NULL, [data] [varbinary](max) NOT NULL, CONSTRAINT [PK__doc] PRIMARY KEY CLUSTERED ([id] ASC)WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]) ON [PRIMARY]")
        Else
            Dim lstSQL As String() = ws.ndGetCreateTableScript(tableName)
            Dim sql As String = _IEnumerable.ndToString(lstSQL, "", "", ";")
            t.ndExeNonQuery(sql)
        End If


    End Sub
    ''' <summary>
    ''' Rows come from the server; an empty query is passed when none is given. Inserts and the flag
    ''' update share one serializable transaction, so a table is either fully loaded and flagged or
    ''' left untouched.
    ''' </summary>
    Private Sub ndSyncTable(ByVal tableName As String, Optional ByVal query As String = "")
        ndSetMessage("Scarico dati: tabella " & tableName)
        Dim d As DataTable = ws.ndGetTableData(tableName, query)

        Using cn As SqlClient.SqlConnection = db.ndOpenCn
            Dim t As SqlClient.SqlTransaction = cn.BeginTransaction(IsolationLevel.Serializable)

            If Not tableName.Equals("MELA_DOC.dbo._doc", StringComparison.OrdinalIgnoreCase) Then
                ' The insert command is built from the table metadata, so ndLoadTablesInfo must
                ' have run after the table was created.
                Dim cmdI = db.ndItem(tableName).ndGetCmdInsert
                For i As Integer = 0 To d.Rows.Count - 1
                    Dim dr As DataRow = d.Rows(i)
                    cmdI.ndExeNonQuery(t, dr)
                Next
            Else
                ' The document table is emptied first, then filled through explicit @id and @data
                ' parameters.
                t.ndExeNonQuery("truncate table MELA_DOC.dbo._doc")
                Dim cmdDoc As New SqlClient.SqlCommand("insert into MELA_DOC.dbo._doc values (@id, @data)", cn, t)
                cmdDoc.Parameters.Add("@id", SqlDbType.BigInt)
                cmdDoc.Parameters.Add("@data", SqlDbType.VarBinary)
                For i As Integer = 0 To d.Rows.Count - 1
                    Dim dr As DataRow = d.Rows(i)
                    cmdDoc.Parameters("@id").Value = dr("id")
                    cmdDoc.Parameters("@data").Value = dr("data")
                    cmdDoc.ExecuteNonQuery()
                Next
            End If

            ' Updates zero rows when tableName has no matching row in offLineQuery.
            Dim cmdSync As New SqlClient.SqlCommand("update offLineQuery set flgSync=1 where tabella=@tabella", cn, t)
            cmdSync.Parameters.Add("@tabella", SqlDbType.VarChar).Value = tableName
            cmdSync.ExecuteNonQuery()
            t.Commit()
        End Using
    End Sub

    Private Sub btnInviaDati_Click(sender As System.Object, e As System.EventArgs) Handles btnInviaDati.Click
        Try
            If Not ndSoftwareAggiornato() Then Exit Sub

            If Not login() Then Exit Sub

            stato = -1 'operazione non permessa
            ndShowButton()


            ndSetMessage("Inizio invio dati al server")

            'recupera uploadCod
            Dim uploadCod As Integer = db.ndExeScalar("select max(uploadCod) uploadCod from offLineQuery")
            If uploadCod = 0 Then uploadCod = ws.ndStartUpload
            ' Only tables still at uploadCod=0 are sent, so a resumed send skips tables already
            ' accepted.
            ndSendTablesToServer(uploadCod)
            ' Local tables are dropped and the state returns to 0 only when the server confirms
            ' the finish; otherwise state 1 lets the user retry.
            If ws.ndFinishUpload(uploadCod) Then
                ndDropTables()
            Else
                ndSetMessage("Invio dati terminato con errore; riprovare più tardi")
                stato = 1
                ndShowButton()
                Exit Sub
            End If

            MsgBox("Invio dati terminato con successo", MsgBoxStyle.OkOnly, "Fine operazione")

            stato = 0
            ndShowButton()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Errore")
            Application.Exit()
        End Try
    End Sub
    Private Sub ndSendTablesToServer(ByVal uploadCod As Integer)
        Dim dt As DataTable = db.ndExeDT("select tabella, queryUpload from offLineQuery where uploadCod=0 order by ordine")
        For Each dr In dt.Rows
            ndSetMessage("Invio dati tabella " & dr("tabella"))
            ' The latest download date across all downloaded companies is read again for each
            ' table.
            ndSendTableToServer(uploadCod, dr, db.ndExeScalar("select max(dateDownload) from aziendeOffline"))

        Next
    End Sub


    ''' <summary>
    ''' A table counts as sent once its uploadCod is set. With an empty queryUpload it is only
    ''' marked; otherwise its rows are queried and sent, and it is marked only if the server accepts
    ''' them, so a refused table keeps 0 and is resent under the same code.
    ''' </summary>
    Private Sub ndSendTableToServer(ByVal uploadCod As Integer, ByVal dr As DataRow, ByVal dateDownload As Date)
        Dim cmd As New SqlClient.SqlCommand("update offLineQuery set uploadCod=@uploadCod where tabella=@tabella")
        cmd.Parameters.Add("@uploadCod", SqlDbType.Int).Value = uploadCod
        cmd.Parameters.Add("@tabella", SqlDbType.VarChar).Value = dr("tabella")

        If dr("queryUpload") = "" Then  'mela_doc
            'tabella normale: esegue la query di aggiornamento stato
            Using cn As SqlClient.SqlConnection = db.ndOpenCn
                cmd.Connection = cn
                cmd.ndExeNonQuery()
            End Using
        Else
            'richiede tutti i dati a sql
            Dim q As String = dr("queryUpload")
            Dim dt As DataTable
            Using cn As SqlClient.SqlConnection = db.ndOpenCn
                Dim sqlCmd As New SqlClient.SqlCommand(q, cn)
                ' The parameter is added only when the query text refers to it.
                If q.Contains("@dateDownload") Then
                    sqlCmd.Parameters.Add("@dateDownload", SqlDbType.DateTime).Value = dateDownload
                End If
                dt = sqlCmd.ndExeDT
                dt.TableName = dr("tabella")
            End Using

            Dim dbName As String
            If dr("tabella").ToString.Equals("MELA_DOC.dbo._doc", StringComparison.OrdinalIgnoreCase) Then
                ' The @tabella parameter was set earlier and keeps the full name, so the status
                ' update still matches the row while the server receives "_doc" with database
                ' MELA_DOC.
                dr("tabella") = "_doc"
                dbName = "MELA_DOC"
            Else
                dbName = "MELA"
            End If
            'invia tutti i dati al server
            If ws.ndSendTableData(uploadCod, dbName, dr("tabella"), dt) Then
                'aggiorna stato
                Using cn As SqlClient.SqlConnection = db.ndOpenCn
                    cmd.Connection = cn
                    cmd.ndExeNonQuery()
                End Using
            End If

        End If

    End Sub


    Private Sub ndDropTables()
        ndSetMessage("Eliminazione tabelle locali")
        Dim dt As DataTable
        ' Every table listed in offLineQuery is dropped, in the list's order.
        dt = db.ndExeDT("select tabella from offLineQuery order by ordine")
        For Each dr In dt.Rows
            db.ndExeNonQuery("drop table " & dr("tabella"))
        Next
    End Sub


    Private Function ndSoftwareAggiornato() As Boolean
        ' Blocks the UI thread until the update check has finished.
        tUpdate.Join() 'attende il controllo dell'aggiornamento
        Select Case isToUpdate

            Case clsUpdateSoftware_base.enIsToUpdate.Unknown
                MsgBox("Connessione con il server non disponibile. Uscire dal programma e riprovare.", MsgBoxStyle.Information, "Attenzione")
                Return False

            Case clsUpdateSoftware_base.enIsToUpdate.No
                'continua 
                Return True

            Case clsUpdateSoftware_base.enIsToUpdate.Yes
                MsgBox("E' disponibile un aggiornamento. Il software verrà aggiornato e riavviato; al termine dell'aggiornamento sarà necessario rieseguire l'operazione.", MsgBoxStyle.Information, "Attenzione")
                ' After the update starts, False stops the caller, which the user must run again.
                up.ndUpdate()
                Return False
            Case Else
                Throw New Exception("caso non gestito")
        End Select
    End Function


    Public Function ndGetWebService() As ndWsMela
        ' A new proxy is built on each call, pointing at the URL in the config.
        Dim ws As New ndWsMela

        ws.Url = cfg.item("ndWsMelaLink")

        Return ws
    End Function
    Private Sub ndSetMessage(ByVal msg As String)
        lblMessage.Text = msg
        lblMessage.Refresh()
        ' The work runs on the UI thread, so DoEvents lets the label repaint and the window
        ' respond during long operations.
        Application.DoEvents()
    End Sub
    Private Function login() As Boolean
        ws = ndGetWebService()

        ' The login dialog checks the credentials against the users table fetched from the server;
        ' on success the user name, the typed password and the user id are kept for later calls.
        Dim frm As New frmLogin(cfg, ws.ndGetTableUsers)
        frm.ShowDialog()
        If frm.ris.autorizzato Then
            user = frm.ris.drUser("userName")
            pwd = frm.txtPassword.Text
            id_users = frm.ris.drUser("id")
        Else
            MsgBox("Utente o password non validi", MsgBoxStyle.OkOnly, "Attenzione")
            Application.Exit()
            Return False 'Application.Exit non ferma l'operazione in corso: il chiamante esce
        End If
        Return True
    End Function


End Class
