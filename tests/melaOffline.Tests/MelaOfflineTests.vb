' Test dei lavori del programma (M1-M3, M5, M7) contro gli stand-in avviati nel processo
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MelaOfflineTests
    Implements IDisposable

    Private cartella As String = IO.Path.Combine(IO.Path.GetTempPath, "mela" & Guid.NewGuid.ToString("N"))
    Private sql As sqlServer.clsSqlServer
    Private mela As wsMela.clsWsMelaHost
    Private upd As wsUpdate.clsWsUpdateHost
    Private db As ns.clsDbSql
    Private ws As melaOffline.ndWsMela
    Private frm As melaOffline.frmMelaOffline
    'risposte ai dialoghi e titoli dei messaggi visti
    Private utente As String = "mario", password As String = "mario1", aziende() As Integer = {0, 1}
    ''' <summary>
    ''' Each dialog closed by ndRispondi adds an entry of the form title: text, such as Fine
    ''' operazione: Scarico riuscito.
    ''' </summary>
    Private titoli As New List(Of String)

    Public Sub New()
        ' WinForms needs an X display, so :99 is used when none is set.
        If Environment.GetEnvironmentVariable("DISPLAY") = "" Then Environment.SetEnvironmentVariable("DISPLAY", ":99")
        IO.Directory.CreateDirectory(cartella)
        sql = New sqlServer.clsSqlServer(cartella, 0)
        sql.ndStart()
        ' wsMela gets a free port from ndPorta, while wsUpdate stays on 18083 with the data from
        ' wsUpdateData next to the test binaries.
        mela = New wsMela.clsWsMelaHost(ndPorta, cartella)
        upd = New wsUpdate.clsWsUpdateHost(18083, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wsUpdateData"))
        IO.File.WriteAllLines(IO.Path.Combine(cartella, "_config.txt"), {"istanza=127.0.0.1," & sql.ndPort, "database=MELA", "user=sa", "pwd=sa", "ver=1", "versione=1", "melaOfflinePath=" & cartella, "ndWsMelaLink=" & mela.Url})
        Environment.CurrentDirectory = cartella
        ' A separate connection the tests use to read and change the MELA database behind the
        ' program's back.
        db = New ns.clsDbSql("127.0.0.1," & sql.ndPort, "MELA", "sa", "sa", 1, 10)
        ws = New melaOffline.ndWsMela With {.Url = mela.Url}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(frm) Then frm.Dispose()
        SqlClient.SqlConnection.ClearAllPools()
        upd.Dispose()
        mela.Dispose()
        sql.ndStop()
    End Sub

    ''' <summary>
    ''' sotto Mono il client ASMX (System.Web) cambia il sistema di configurazione: si rimette quello del .config dei test
    ''' </summary>
    Private Shared Sub ndConfig()
        Dim cm As Type = GetType(Configuration.ConfigurationManager)
        ' Puts a fresh ClientConfigurationSystem into ConfigurationManager's private static
        ' configSystem; the type has no public constructor, hence the True argument. It is called
        ' before code that reads the configuration, as in ndAvvia and M5.
        cm.GetField("configSystem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Activator.CreateInstance(cm.Assembly.GetType("System.Configuration.ClientConfigurationSystem"), True))
    End Sub

    Private Shared Function ndPorta() As Integer
        ' Port 0 lets the system pick a free loopback port, which is read back and released at
        ' once for the host to bind.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        ndPorta = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    Private Function ndCampo(ByVal nome As String) As Object
        ' Reads a private instance field of the form under test by reflection.
        Return GetType(melaOffline.frmMelaOffline).GetField(nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
    End Function

    Private Function ndCtl(ByVal f As Form, ByVal nome As String) As Control
        ' Searches nested controls too; when nothing matches, the (0) index throws
        ' IndexOutOfRangeException.
        Return f.Controls.Find(nome, True)(0)
    End Function

    ''' <summary>
    ''' apre la finestra principale come all'avvio e attende il controllo dell'aggiornamento
    ''' </summary>
    Private Sub ndAvvia()
        ndConfig()
        frm = New melaOffline.frmMelaOffline
        frm.Show()
        ' Polls for up to 60 seconds, pumping messages, until the form has its db field and
        ' isToUpdate is no longer 0. A timeout simply returns and leaves the later assertions to
        ' fail.
        Dim fine As Date = Now.AddSeconds(60)
        While (IsNothing(ndCampo("db")) OrElse CInt(ndCampo("isToUpdate")) = 0) AndAlso Now < fine
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' preme il bottone; un timer risponde ai dialoghi che si aprono (login, aziende, messaggi)
    ''' </summary>
    Private Sub ndClick(ByVal bottone As String)
        ' A WinForms timer ticks on this thread, inside the message loop of any modal dialog the
        ' click opens, so ndRispondi can fill that dialog and close it. Leaving the Using disposes
        ' the timer and stops the answers.
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, AddressOf ndRispondi
            tmr.Start()
            CType(ndCtl(frm, bottone), Button).PerformClick()
        End Using
    End Sub

    Private Sub ndRispondi(ByVal sender As Object, ByVal e As EventArgs)
        ' Takes a snapshot, because confirming or closing a dialog changes OpenForms during the
        ' loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            If TypeOf f Is melaOffline.frmLogin Then
                ndCtl(f, "txtUser").Text = utente
                ndCtl(f, "txtPassword").Text = password
                CType(ndCtl(f, "btnOk"), Button).PerformClick()
            ElseIf TypeOf f Is melaOffline.frmAziende Then
                Dim clb As CheckedListBox = ndCtl(f, "clbAziende")
                For Each i As Integer In aziende
                    clb.SetItemChecked(i, True)
                Next
                CType(ndCtl(f, "btnOk"), Button).PerformClick()
            ElseIf Not TypeOf f Is melaOffline.frmMelaOffline Then
                ' The text comes from a private msgbox_text field when the form type has one;
                ' otherwise it is left empty.
                Dim testo = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                titoli.Add(f.Text & ": " & If(IsNothing(testo), "", testo.GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Private Function ndConta(ByVal tabella As String) As Long
        ' tabella is pasted into the SQL, so it may carry a where clause or a three-part name, as
        ' the tests use.
        Return CLng(db.ndExeScalar("select count(*) from " & tabella))
    End Function

    <Fact>
    Public Sub M1_AvvioMostraIBottoniDelloStato()
        ndAvvia()
        ' Without an aziendeOffLine table only the download button shows. Once the table has a
        ' row, a restarted form shows btnMela and btnInviaDati instead.
        Assert.True(ndCtl(frm, "btnScarico").Visible)
        Assert.False(ndCtl(frm, "btnInviaDati").Visible)
        ' Disposed before the second ndAvvia replaces frm.
        frm.Dispose()
        db.ndExeNonQuery("create table aziendeOffLine (id bigint)")
        Dim cmd As New SqlClient.SqlCommand("insert into aziendeOffLine (id) values (@id)")
        cmd.Parameters.AddWithValue("@id", 1)
        db.ndExeNonQuery(cmd)
        ndAvvia()
        Assert.False(ndCtl(frm, "btnScarico").Visible)
        Assert.True(ndCtl(frm, "btnMela").Visible AndAlso ndCtl(frm, "btnInviaDati").Visible)
    End Sub

    <Fact>
    Public Sub M2_ScaricoDueAziende()
        ndAvvia()
        ndClick("btnScarico")
        Assert.Equal({"Fine operazione: Scarico riuscito"}, titoli)
        ' Both checked companies are recorded for user 1.
        Assert.Equal(2, ndConta("aziendeOffLine where id_Users=1"))
        Assert.Equal(4, ndConta("clienti"))
        Assert.Equal(2, ndConta("MELA_DOC.dbo._doc"))
        Assert.Equal(2, ndConta("vClientiAziende"))
        Assert.Equal(4, ndConta("offLineQuery where flgSync=1"))
        Dim dr As DataRow = db.ndExeDR("select id, idMaxUsable from _id")
        ' Worked example: if _id.id is 100, the check expects idMaxUsable to be 10000097.
        Assert.Equal(CLng(dr("id")) + 10000000 - 3, CLng(dr("idMaxUsable")))
        'le aziende restano bloccate sul server
        Assert.Equal("", ws.ndLockLstAziende(2, "pc", {2L}))
        Assert.True(ndCtl(frm, "btnInviaDati").Visible)
        'password errata: l'invio non parte e i dati locali restano
        password = "errata"
        titoli.Clear()
        ' With the wrong password the send stops at login: only the warning appears, and the 4
        ' clienti rows stay.
        ndClick("btnInviaDati")
        Assert.Equal({"Attenzione: Utente o password non validi"}, titoli)
        Assert.Equal(4, ndConta("clienti"))
    End Sub

    <Fact>
    Public Sub M2_AziendaGiaBloccataFermaLoScarico()
        ' Company 2 is locked before the form starts, so the download must fail. No dialog
        ' appears, the error shows only in lblMessage, and no aziendeOffLine row is written.
        Assert.NotEqual("", ws.ndLockLstAziende(2, "pc", {2L}))
        ndAvvia()
        ndClick("btnScarico")
        Assert.Empty(titoli)
        Assert.Equal("Scarico dati terminato con errore; riprovare più tardi", ndCtl(frm, "lblMessage").Text)
        Assert.Equal(0, ndConta("aziendeOffLine"))
    End Sub

    <Fact>
    Public Sub M3_InvioDatiAlServer()
        ndAvvia()
        ndClick("btnScarico")
        Dim cmd As New SqlClient.SqlCommand("update clienti set nome=@nome, dataMod=@data where id=@id")
        cmd.Parameters.AddWithValue("@nome", "Rossi modificato")
        cmd.Parameters.AddWithValue("@data", Now.AddDays(1))
        cmd.Parameters.AddWithValue("@id", 1)
        db.ndExeNonQuery(cmd)
        titoli.Clear()
        'il server non chiude un invio che non conosce: nessun successo, i dati restano da inviare
        db.ndExeNonQuery("update offLineQuery set uploadCod=99")
        ndClick("btnInviaDati")
        Assert.Empty(titoli)
        Assert.True(ndCtl(frm, "btnInviaDati").Visible)
        db.ndExeNonQuery("update offLineQuery set uploadCod=0")
        ndClick("btnInviaDati")
        Assert.Equal({"Fine operazione: Invio dati terminato con successo"}, titoli)
        ' The change is read back from the server through wsMela.
        Assert.Equal("Rossi modificato", ws.ndGetTableData("clienti", "select nome from clienti where id=1").Rows(0)(0))
        'sbloccate sul server, tabelle locali eliminate
        Assert.NotEqual("", ws.ndLockLstAziende(2, "pc", {1L, 2L}))
        Assert.Equal(0, ndConta("INFORMATION_SCHEMA.TABLES where table_name='clienti'"))
        Assert.True(ndCtl(frm, "btnScarico").Visible)
    End Sub

    <Fact>
    Public Sub Login_PasswordGiustaESbagliata()
        Dim dtUsers As DataTable = ws.ndGetTableUsers
        For Each pwd As String In {"mario1", "sbagliata"}
            Using f As New melaOffline.frmLogin(Nothing, dtUsers)
                f.Show()
                ' The name is typed as Mario against the user mario, so the match ignores case.
                ' Only mario1 authorises, and then drUser is user 1.
                ndCtl(f, "txtUser").Text = "Mario"
                ndCtl(f, "txtPassword").Text = pwd
                CType(ndCtl(f, "btnOk"), Button).PerformClick()
                Assert.Equal(pwd = "mario1", f.ris.autorizzato)
                If f.ris.autorizzato Then Assert.Equal(1L, CLng(f.ris.drUser("id")))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Aziende_SceltaDiPiuAziende()
        ' This is user 2's list: checking positions 0 and 1 yields company ids 2 and 3.
        Using f As New melaOffline.frmAziende(ws.ndGetLstAziende(2))
            f.Show()
            Dim clb As CheckedListBox = ndCtl(f, "clbAziende")
            clb.SetItemChecked(0, True)
            clb.SetItemChecked(1, True)
            CType(ndCtl(f, "btnOk"), Button).PerformClick()
            Assert.Equal({2L, 3L}, f.lstIdAziende)
        End Using
    End Sub

    <Fact>
    Public Sub M5_ControlloAggiornamento()
        ndConfig()
        Dim up As New update.ndWebServiceUpdate.clsUpdateSoftware("melaOffline", "update.exe", "melaOffline.exe")
        Dim client As New update.ndWebServiceUpdate.ndWebServiceUpdateSoapClient
        ' v is the server's current version, so passing v gives No and passing v - 1 gives Yes.
        Dim v As Integer = client.ndGetVersion("melaOffline", Nothing)
        Assert.Equal(update.ndWebServiceUpdate.clsUpdateSoftware_base.enIsToUpdate.No, up.ndIsToUpdate(v))
        Assert.Equal(update.ndWebServiceUpdate.clsUpdateSoftware_base.enIsToUpdate.Yes, up.ndIsToUpdate(v - 1))
        upd.Dispose()
        ' The new host listens on a different port, so the client no longer reaches a service and
        ' the check returns Unknown.
        upd = New wsUpdate.clsWsUpdateHost(ndPorta)
        Assert.Equal(update.ndWebServiceUpdate.clsUpdateSoftware_base.enIsToUpdate.Unknown, up.ndIsToUpdate(v))
    End Sub

    <Fact>
    Public Sub M7_ChiamateAsincrone()
        Dim fatto As New Threading.ManualResetEvent(False)
        Dim utenti As DataTable = Nothing, errore As Exception = Nothing
        ' The completed event may arrive on another thread, so the test waits on a
        ' ManualResetEvent with a 30-second limit.
        AddHandler ws.ndGetTableUsersCompleted, Sub(s, e)
                                                    utenti = e.Result
                                                    fatto.Set()
                                                End Sub
        ws.ndGetTableUsersAsync()
        Assert.True(fatto.WaitOne(30000))
        Assert.Equal(3, utenti.Rows.Count)
        ' The Begin/End pair must return the same version through the older asynchronous pattern.
        Assert.Equal("1", ws.EndndGetVersion(ws.BeginndGetVersion(Nothing, Nothing, Nothing)))
        'un errore del servizio arriva in Error, e Result lo rilancia
        fatto.Reset()
        AddHandler ws.ndGetTableDataCompleted, Sub(s, e)
                                                   errore = e.Error
                                                   fatto.Set()
                                               End Sub
        ' An unknown table makes the service call fail, so e.Error must be set.
        ws.ndGetTableDataAsync("nonEsiste", "")
        Assert.True(fatto.WaitOne(30000))
        Assert.NotNull(errore)
    End Sub
End Class
