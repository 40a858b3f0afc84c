' Esempio della libreria ns: file di parametri (clsParTxt) e query su SQL Server (clsDbSql); uso: nsExample.exe [fileParametri]
Module nsExample
    Sub Main(ByVal args() As String)
        Dim fileName As String = If(args.Length > 0, args(0), "example.txt")
        If Not IO.File.Exists(fileName) Then IO.File.WriteAllText(fileName, "")
        'parametri mancanti: valori di default, poi salvo
        Dim cfg As New ns.clsParTxt
        cfg.ndLoad(fileName)
        If IsNothing(cfg("istanza")) Then
            cfg("istanza") = "127.0.0.1,14330" : cfg("database") = "MELA" : cfg("user") = "sa" : cfg("pwd") = "sa"
            cfg.ndSave()
        End If

        Dim db As New ns.clsDbSql(cfg("istanza"), cfg("database"), cfg("user"), cfg("pwd"), 1, 10)
        Console.WriteLine("tabelle e viste in " & cfg("database") & ": " & db.ndExeScalar("select count(*) from INFORMATION_SCHEMA.TABLES"))
        'i valori vanno sempre come parametri
        Dim cmd As New SqlCommand("select count(*) from INFORMATION_SCHEMA.TABLES where TABLE_TYPE = @tipo")
        cmd.Parameters.AddWithValue("@tipo", "BASE TABLE")
        Console.WriteLine("di cui tabelle: " & db.ndExeScalar(cmd))
    End Sub
End Module
