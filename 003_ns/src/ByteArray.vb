''' <summary>
''' Holds shared defaults and byte-array extension methods: costanti supplies a default key, IV and
''' a 16-symbol alphabet, and _byteArray uses them for Rijndael encryption with a 256-bit block,
''' hashing, text decoding, a dash-grouped code string, BinaryFormatter deserialization and GZip
''' compression. The parameterless ndCrypt and ndDecrypt read costanti.k2 and costanti.i2 at call
''' time, so both sides must see the same arrays.
''' </summary>
Friend Module costanti
    'chiave e vettore di inizializzazione da impostare
    Public k2() As Byte = New Byte(19) {}
    ''' <summary>
    ''' Thirty-two bytes, one block at the 256-bit BlockSize set by every Rijndael method here,
    ''' which is the IV length those methods require.
    ''' </summary>
    Public i2() As Byte = New Byte(31) {}
    ''' <summary>
    ''' Sixteen symbols, one per nibble value 0 to 15, for ndToCodeString.
    ''' </summary>
    Public caratteriFacili() As Char = {"1", "2", "3", "4", "5", "6", "7", "8", "9", "A", "C", "E", "F", "W", "K", "X"}
End Module
Public Module _byteArray
#Region "Metodi"
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndToStr(ByVal arrByte() As Byte) As String
        If IsNothing(arrByte) Then Return ""
        ' Uses the system default encoding, so the result depends on the machine; Nothing yields
        ' an empty string instead of throwing.
        Return System.Text.Encoding.Default.GetString(arrByte)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndHashSHA1(ByVal arrByte() As Byte) As Byte()
        Dim sHash As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
        Return sHash.ComputeHash(arrByte)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndHashMD5(ByVal arrByte() As Byte) As Byte()
        Dim sHash As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Return sHash.ComputeHash(arrByte)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndDecrypt(ByVal arrByte() As Byte) As Byte()
        Dim r As System.Security.Cryptography.Rijndael = System.Security.Cryptography.Rijndael.Create()
        r.BlockSize = 256
        Dim transform As System.Security.Cryptography.ICryptoTransform = r.CreateDecryptor(costanti.k2, costanti.i2)
        ' Handles the whole array in one call and removes the padding; a wrong key, wrong IV or
        ' altered data usually throws a CryptographicException here.
        Return transform.TransformFinalBlock(arrByte, 0, arrByte.Length)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndDecrypt(ByVal arrByte() As Byte, ByVal k() As Byte, ByVal i() As Byte) As Byte()
        Dim r As System.Security.Cryptography.Rijndael = System.Security.Cryptography.Rijndael.Create()
        r.BlockSize = 256
        Dim transform As System.Security.Cryptography.ICryptoTransform = r.CreateDecryptor(k, i)
        Return transform.TransformFinalBlock(arrByte, 0, arrByte.Length)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndCrypt(ByVal arr() As Byte) As Byte()
        Return ndCrypt(arr, costanti.k2, costanti.i2)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ndCrypt(ByVal arr() As Byte, ByVal k() As Byte, ByVal i() As Byte) As Byte()
        Dim r As System.Security.Cryptography.Rijndael = System.Security.Cryptography.Rijndael.Create()
        r.BlockSize = 256
        Dim transform As System.Security.Cryptography.ICryptoTransform = r.CreateEncryptor(k, i)
        ' The default PKCS7 padding always pads, so 10 input bytes give 32 output bytes and
        ' exactly 32 give 64.
        Return transform.TransformFinalBlock(arr, 0, arr.Length)
    End Function
    ''' <summary>
    ''' Valore particolarmente indicato per sale
    ''' </summary>
    ''' <param name="arrayByte">Array in cui vengono utilizzate solo le ultime 2 cifre decimali</param>
    ''' <param name="maxCodeLength">Lunghezza massima del parametro</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndToCodeString(ByVal arrayByte() As Byte, Optional ByVal maxCodeLength As Integer = Integer.MaxValue, Optional ByVal blockLength As Integer = Integer.MaxValue) As String
        Dim rit As String = ""
        Dim i As Integer
        Dim b, c, d As Byte
        For i = 0 To arrayByte.Length - 1
            b = arrayByte(i)
            ' The low nibble is written first: byte 43 (0x2B) gives c=11 and d=2, so 'E' then '3'.
            c = b Mod 16
            d = b \ 16

            ' Dashes follow the symbol count: with blockLength 4, byte 2 starts at symbol 4 and
            ' gets a leading dash ("xxxx-xxxx"); with blockLength 3, byte 1 ends at symbol 3, so
            ' the dash splits its pair.
            If (i * 2) Mod blockLength = 0 AndAlso i <> 0 Then
                'se è il primo, non ci saranno più
                rit &= "-" & costanti.caratteriFacili(c) & costanti.caratteriFacili(d)
            ElseIf (i * 2 + 1) Mod blockLength = 0 Then
                rit = rit & costanti.caratteriFacili(c) & "-" & costanti.caratteriFacili(d)
            Else
                rit = rit & costanti.caratteriFacili(c) & costanti.caratteriFacili(d)
            End If
            ' With maxCodeLength 5 the loop stops after byte 2, holding 6 symbols with i still 2.
            If (i + 1) * 2 >= maxCodeLength Then Exit For
        Next
        ' i below the length means the loop exited early; an odd limit overshoots by one symbol,
        ' so 6 symbols are cut to 5. A completed loop leaves i equal to the length and skips this.
        If i < arrayByte.Length AndAlso (i + 1) * 2 > maxCodeLength Then
            Return rit.Substring(0, rit.Length - 1)
        End If
        Return rit
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndIsEqual(ByVal b1() As Byte, ByVal b2() As Byte) As Boolean
        Return _object.ndIsEqual(b1, b2, False)
    End Function
#Region "Serialize"
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndDeserialize(ByVal flusso() As Byte) As Object
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim stream As New System.IO.MemoryStream(flusso)
        Return formatter.Deserialize(stream)
    End Function

#End Region
#Region "Compress"
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndZip(ByVal dati() As Byte) As Byte()
        Dim memoTemp As New System.IO.MemoryStream()
        Dim str As New System.IO.Compression.GZipStream(memoTemp, System.IO.Compression.CompressionMode.Compress, True)
        str.Write(dati, 0, dati.Length)
        ' Closing flushes the last compressed data and the GZip footer; leaveOpen True keeps
        ' memoTemp readable afterwards.
        str.Close()
        Return memoTemp.ToArray()
    End Function
    ''' <summary>
    ''' Restuisce array decompresso
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndUnzip(ByVal dati() As Byte) As Byte()
        Dim rit As New System.IO.MemoryStream(1000)
        ndUnzip(dati, rit)
        Return rit.ToArray
    End Function
    ''' <summary>
    ''' Decomprime il file e sputa l'output sullo stream
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ndUnzip(ByVal dati() As Byte, ByVal streamOutput As System.IO.Stream)
        Dim result(999) As Byte
        Dim bytesOutput As Integer
        Dim read As New System.IO.MemoryStream(dati)
        Using str As New System.IO.Compression.GZipStream(read, System.IO.Compression.CompressionMode.Decompress, True)
            Do
                ' Copies in 1000-byte chunks until Read returns 0; streamOutput is left open for
                ' the caller.
                bytesOutput = str.Read(result, 0, result.Length)
                If bytesOutput = 0 Then Exit Do
                streamOutput.Write(result, 0, bytesOutput)
            Loop
        End Using
    End Sub
#End Region
#End Region
End Module
