' Stand-in for Microsoft SQL Server, on which Optima keeps its databases and which can't be had
' here. It listens for TDS on 127.0.0.1 (port from the command line), lets Mono's SqlClient log in
' with a SQL login, runs the statements it receives (batches, and sp_executesql with parameters)
' on SQLite and answers with their rows. Each database is one SQLite file in the data folder; its
' schema CDN is a second file, attached as CDN, so that names such as CDN.Bazy stand as they are.
' A new data folder is filled by the seed script: "USE name" lines switch (and create) the
' database, "GO" lines end a batch.
' Usage: mono SqlServerStandIn.exe <port> <data folder> [seed script]
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class Serwer_SQL

    Private ReadOnly _Folder As String
    Private _Nasluch As TcpListener
    Private ReadOnly _Klienci As New List(Of TcpClient)

    Public Shared Sub Main(args As String())
        Dim serwer As New Serwer_SQL(args(1), If(args.Length > 2, args(2), ""))
        serwer.Start(CInt(args(0)))
        Console.WriteLine("SQL Server stand-in: 127.0.0.1," & args(0) & ", data in " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(Folder As String, Skrypt As String)
        _Folder = Folder
        Dim nowy As Boolean = Not IO.Directory.Exists(Folder)
        IO.Directory.CreateDirectory(Folder)
        If nowy AndAlso Skrypt <> "" Then Wykonaj_Skrypt(IO.File.ReadAllText(Skrypt))
    End Sub

    Private Sub Wykonaj_Skrypt(Skrypt As String)
        Dim baza As SqliteConnection = Nothing
        Dim partia As New StringBuilder
        For Each linia In Skrypt.Split({vbLf}, StringSplitOptions.None).Select(Function(l) l.TrimEnd)
            Dim use = Regex.Match(linia, "^USE\s+(\w+)$", RegexOptions.IgnoreCase)
            If use.Success Then
                If baza IsNot Nothing Then baza.Dispose()
                baza = Otworz(use.Groups(1).Value, True)
            ElseIf linia.Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                Using cmd As New SqliteCommand(partia.ToString, baza) : cmd.ExecuteNonQuery() : End Using
                partia.Clear()
            Else
                partia.AppendLine(linia)
            End If
        Next
        If baza IsNot Nothing Then baza.Dispose()
    End Sub

    Private Function Otworz(Nazwa As String, Czy_Utworz As Boolean) As SqliteConnection
        Dim plik = IO.Path.Combine(_Folder, Nazwa & ".db")
        If Not Czy_Utworz AndAlso Not IO.File.Exists(plik) Then Return Nothing
        Dim pol As New SqliteConnection("Data Source=" & plik)
        pol.Open()
        Using cmd As New SqliteCommand("ATTACH DATABASE @plik AS CDN", pol)
            cmd.Parameters.AddWithValue("@plik", IO.Path.Combine(_Folder, Nazwa & ".CDN.db"))
            cmd.ExecuteNonQuery()
        End Using
        Return pol
    End Function

    Public Sub Start(Port As Integer)
        _Nasluch = New TcpListener(IPAddress.Loopback, Port)
        _Nasluch.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        _Nasluch.Start()
        Dim t As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim klient = _Nasluch.AcceptTcpClient()
                        SyncLock _Klienci : _Klienci.Add(klient) : End SyncLock
                        Dim w As New Threading.Thread(Sub() Obsluz(klient)) With {.IsBackground = True}
                        w.Start()
                    Loop
                Catch ex As Exception
                    ' the listener was stopped
                End Try
            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>Stops listening and drops every open connection.</summary>
    Public Sub Zatrzymaj()
        _Nasluch.Stop()
        SyncLock _Klienci
            For Each k In _Klienci : k.Close() : Next
            _Klienci.Clear()
        End SyncLock
    End Sub

    Private Sub Obsluz(Klient As TcpClient)
        Dim strumien = Klient.GetStream()
        Dim baza As SqliteConnection = Nothing
        Try
            Do
                Dim typ As Byte
                Dim dane = Czytaj_Pakiet(strumien, typ)
                If dane Is Nothing Then Exit Do
                Dim odp As New IO.MemoryStream
                Select Case typ
                    Case &H12 ' PRELOGIN: VERSION, and ENCRYPTION 2 (not supported), so no TLS
                        odp.Write({0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2}, 0, 18)
                    ' Unlike SQL Server, which checks the login's name and password, this stub
                    ' reads only the database name from LOGIN7. It accepts any credentials when
                    ' that database's file exists.
                    Case &H10 ' LOGIN7: the database is at ibDatabase/cchDatabase (offset 68)
                        Dim nazwa = Encoding.Unicode.GetString(dane, BitConverter.ToUInt16(dane, 68), BitConverter.ToUInt16(dane, 70) * 2)
                        baza = Otworz(nazwa, False)
                        If baza Is Nothing Then
                            Blad(odp, 4060, "Cannot open database """ & nazwa & """ requested by the login.")
                        Else
                            Dim prog = Encoding.Unicode.GetBytes("Microsoft SQL Server")
                            Token(odp, &HAD, New Byte() {1, &H74, 0, 0, 4, CByte(prog.Length \ 2)}.Concat(prog).Concat({16, 0, 0, 0}).ToArray)
                            Zmiana_Bazy(odp, nazwa)
                            Token(odp, &HE3, {7, 5, 9, 4, &HD0, 0, &H34, 0})
                            Token(odp, &HE3, {4, 4, 52, 0, 48, 0, 57, 0, 54, 0, 4, 52, 0, 48, 0, 57, 0, 54, 0})
                        End If
                        Done(odp, 0, 0)
                    Case &H1 ' SQL_BATCH: UTF-16 text after ALL_HEADERS
                        Dim naglowki = BitConverter.ToInt32(dane, 0)
                        baza = Wykonaj(odp, baza, Encoding.Unicode.GetString(dane, naglowki, dane.Length - naglowki), New List(Of SqliteParameter))
                    Case &H3 ' RPC: sp_executesql (statement, declarations, then the parameters)
                        ' Unlike SQL Server, which runs whichever procedure the RPC names, this
                        ' stub skips the name or procedure ID. It treats every call as
                        ' sp_executesql, dropping the declarations parameter and binding the rest
                        ' by their own names.
                        Dim r As New Czytnik(dane, BitConverter.ToInt32(dane, 0))
                        Dim dl = r.U16()
                        If dl = &HFFFF Then r.U16() Else r.Tekst(dl)
                        r.U16()
                        Dim wartosci As New List(Of SqliteParameter)
                        While r.Pozycja < dane.Length
                            Dim nazwa = r.Tekst(r.U8())
                            r.U8()
                            wartosci.Add(New SqliteParameter(nazwa, r.Wartosc()))
                        End While
                        Dim polecenie = CStr(wartosci(0).Value)
                        baza = Wykonaj(odp, baza, polecenie, wartosci.Skip(2).ToList)
                    Case Else
                        Done(odp, 0, 0)
                End Select
                Wyslij(strumien, odp.ToArray)
            Loop
        Catch ex As Exception
            ' the client went away or the server was stopped
        Finally
            Klient.Close()
            If baza IsNot Nothing Then baza.Dispose()
        End Try
    End Sub

    ''' <summary>Runs one batch; gives back the connection, another one after USE.</summary>
    Private Function Wykonaj(Odp As IO.MemoryStream, Baza As SqliteConnection, Polecenie As String, Parametry As List(Of SqliteParameter)) As SqliteConnection
        ' A USE is honoured only when it is the whole batch. SQL Server also switches on a USE
        ' inside a longer batch, but here such a batch goes to SQLite, which has no USE statement.
        Dim use = Regex.Match(Polecenie, "^\s*use\s+\[?(\w+)\]?\s*;?\s*$", RegexOptions.IgnoreCase)
        If use.Success Then
            Dim nowa = Otworz(use.Groups(1).Value, False)
            If nowa Is Nothing Then
                Blad(Odp, 911, "Database '" & use.Groups(1).Value & "' does not exist.")
                Done(Odp, 2, 0)
                Return Baza
            End If
            Baza.Dispose()
            Zmiana_Bazy(Odp, use.Groups(1).Value)
            Done(Odp, 0, 0)
            Return nowa
        End If
        Try
            Using cmd As New SqliteCommand(Polecenie, Baza)
                cmd.Parameters.AddRange(Parametry.ToArray)
                Using rd = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then Wyniki(Odp, rd)
                    Loop While rd.NextResult()
                    Done(Odp, &H10, Math.Max(rd.RecordsAffected, 0))
                End Using
            End Using
        Catch ex As SqliteException
            ' Every SQLite error is answered as error 208 whatever its cause, while SQL Server
            ' gives a number that matches the actual fault.
            Blad(Odp, 208, ex.Message)
            Done(Odp, 2, 0)
        End Try
        Return Baza
    End Function

    ''' <summary>COLMETADATA and ROWs: whole numbers as BIGINT, other numbers as FLOAT, the rest as NVARCHAR.</summary>
    Private Sub Wyniki(Odp As IO.MemoryStream, Rd As SqliteDataReader)
        Dim wiersze As New List(Of Object())
        While Rd.Read()
            Dim w(Rd.FieldCount - 1) As Object
            Rd.GetValues(w)
            wiersze.Add(w)
        End While
        Dim typy(Rd.FieldCount - 1) As Byte
        Dim meta As New List(Of Byte) From {&H81, CByte(Rd.FieldCount And &HFF), CByte(Rd.FieldCount >> 8)}
        For i = 0 To Rd.FieldCount - 1
            Dim k = i
            Dim niepuste = wiersze.Select(Function(w) w(k)).Where(Function(v) Not IsDBNull(v)).ToList
            ' Unlike SQL Server, which reports each column's declared type, this stub infers the
            ' type from the returned values. A column with no rows or only NULLs is sent as
            ' NVARCHAR, and one mixing whole numbers with reals is sent as FLOAT.
            typy(i) = If(niepuste.Count > 0 AndAlso niepuste.All(Function(v) TypeOf v Is Long), &H26, If(niepuste.Count > 0 AndAlso niepuste.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double), &H6D, &HE7))
            meta.AddRange(New Byte() {0, 0, 0, 0, 1, 0, typy(i)})
            meta.AddRange(If(typy(i) = &HE7, New Byte() {&H40, &H1F, 9, 4, &HD0, 0, &H34}, New Byte() {8}))
            meta.Add(CByte(Rd.GetName(i).Length)) : meta.AddRange(Encoding.Unicode.GetBytes(Rd.GetName(i)))
        Next
        Odp.Write(meta.ToArray, 0, meta.Count)
        For Each w In wiersze
            Odp.WriteByte(&HD1)
            For i = 0 To w.Length - 1
                Dim b() As Byte
                If IsDBNull(w(i)) Then
                    b = If(typy(i) = &HE7, New Byte() {&HFF, &HFF}, New Byte() {0})
                ElseIf typy(i) = &H26 Then
                    b = New Byte() {8}.Concat(BitConverter.GetBytes(CLng(w(i)))).ToArray
                ElseIf typy(i) = &H6D Then
                    b = New Byte() {8}.Concat(BitConverter.GetBytes(CDbl(w(i)))).ToArray
                Else
                    Dim t = Encoding.Unicode.GetBytes(Convert.ToString(w(i), Globalization.CultureInfo.InvariantCulture))
                    b = BitConverter.GetBytes(CUShort(t.Length)).Concat(t).ToArray
                End If
                Odp.Write(b, 0, b.Length)
            Next
        Next
    End Sub

    Private Shared Sub Token(Odp As IO.MemoryStream, Typ As Byte, Dane As Byte())
        Odp.WriteByte(Typ)
        Odp.Write(BitConverter.GetBytes(CUShort(Dane.Length)), 0, 2)
        Odp.Write(Dane, 0, Dane.Length)
    End Sub

    Private Shared Sub Zmiana_Bazy(Odp As IO.MemoryStream, Nazwa As String)
        Dim t = Encoding.Unicode.GetBytes(Nazwa)
        Token(Odp, &HE3, New Byte() {1, CByte(Nazwa.Length)}.Concat(t).Concat({CByte(0)}).ToArray)
    End Sub

    Private Shared Sub Done(Odp As IO.MemoryStream, Status As UShort, Wiersze As Long)
        Odp.WriteByte(&HFD)
        Odp.Write(BitConverter.GetBytes(Status), 0, 2)
        Odp.Write({0, 0}, 0, 2)
        Odp.Write(BitConverter.GetBytes(Wiersze), 0, 8)
    End Sub

    Private Shared Sub Blad(Odp As IO.MemoryStream, Numer As Integer, Tekst As String)
        Dim t = Encoding.Unicode.GetBytes(Tekst)
        Token(Odp, &HAA, BitConverter.GetBytes(Numer).Concat({CByte(1), CByte(16)}).Concat(BitConverter.GetBytes(CUShort(Tekst.Length))).Concat(t).Concat({0, 0, 0, 0, 0, 0}).ToArray)
    End Sub

    Private Shared Function Czytaj_Pakiet(Strumien As IO.Stream, ByRef Typ As Byte) As Byte()
        Dim dane As New IO.MemoryStream
        Do
            Dim nagl = Czytaj(Strumien, 8)
            If nagl Is Nothing Then Return Nothing
            Typ = nagl(0)
            Dim tresc = Czytaj(Strumien, nagl(2) * 256 + nagl(3) - 8)
            If tresc Is Nothing Then Return Nothing
            dane.Write(tresc, 0, tresc.Length)
            If (nagl(1) And 1) = 1 Then Return dane.ToArray
        Loop
    End Function

    Private Shared Function Czytaj(Strumien As IO.Stream, Ile As Integer) As Byte()
        Dim b(Ile - 1) As Byte
        Dim jest = 0
        While jest < Ile
            Dim n = Strumien.Read(b, jest, Ile - jest)
            If n = 0 Then Return Nothing
            jest += n
        End While
        Return b
    End Function

    ''' <summary>Sends a tabular result (type 4) in packets of at most 4096 bytes.</summary>
    Private Shared Sub Wyslij(Strumien As IO.Stream, Dane As Byte())
        ' The packet size is fixed at 4096 bytes. SQL Server instead uses the packet size
        ' negotiated at login.
        Dim poz = 0, nr = 1
        Do
            Dim ile = Math.Min(4088, Dane.Length - poz)
            Dim koniec = poz + ile >= Dane.Length
            Dim nagl As Byte() = {4, CByte(If(koniec, 1, 0)), CByte((ile + 8) >> 8), CByte((ile + 8) And &HFF), 0, 0, CByte(nr And &HFF), 0}
            Strumien.Write(nagl, 0, 8)
            Strumien.Write(Dane, poz, ile)
            poz += ile : nr += 1
            If koniec Then Exit Do
        Loop
    End Sub

    ''' <summary>Reads the parameters of an RPC request.</summary>
    Private Class Czytnik
        Private ReadOnly _Dane As Byte()
        Public Pozycja As Integer

        Public Sub New(Dane As Byte(), Start As Integer)
            _Dane = Dane : Pozycja = Start
        End Sub

        Public Function U8() As Integer
            Pozycja += 1
            Return _Dane(Pozycja - 1)
        End Function

        Public Function U16() As Integer
            Pozycja += 2
            Return BitConverter.ToUInt16(_Dane, Pozycja - 2)
        End Function

        Public Function Tekst(Znaki As Integer) As String
            Pozycja += Znaki * 2
            Return Encoding.Unicode.GetString(_Dane, Pozycja - Znaki * 2, Znaki * 2)
        End Function

        Private Function Bajty(Ile As Integer) As Byte()
            Pozycja += Ile
            Return _Dane.Skip(Pozycja - Ile).Take(Ile).ToArray
        End Function

        ''' <summary>TYPE_INFO and the value of one parameter.</summary>
        Public Function Wartosc() As Object
            Dim typ = U8()
            Select Case typ
                Case &HE7, &HEF ' NVARCHAR, NCHAR: max length, collation, then the value (PLP for max)
                    Dim maks = U16() : Pozycja += 5
                    If maks <> &HFFFF Then
                        Dim dl = U16()
                        Return If(dl = &HFFFF, CObj(DBNull.Value), Tekst(dl \ 2))
                    End If
                    Dim calosc = BitConverter.ToUInt64(Bajty(8), 0)
                    If calosc = &HFFFFFFFFFFFFFFFFUL Then Return DBNull.Value
                    Dim sb As New StringBuilder
                    Do
                        Dim kawalek = BitConverter.ToInt32(Bajty(4), 0)
                        If kawalek = 0 Then Exit Do
                        sb.Append(Tekst(kawalek \ 2))
                    Loop
                    Return sb.ToString
                Case &H63 ' NTEXT
                    Pozycja += 4 + 5
                    Dim dl = BitConverter.ToInt32(Bajty(4), 0)
                    Return If(dl = -1, CObj(DBNull.Value), Tekst(dl \ 2))
                Case &H26, &H6D, &H68, &H6F, &H6A, &H6C ' INTN, FLTN, BITN, DATETIMEN, DECIMALN, NUMERICN
                    U8()
                    Dim skala = 0
                    If typ = &H6A Or typ = &H6C Then U8() : skala = U8()
                    Dim dl = U8()
                    If dl = 0 Then Return DBNull.Value
                    Dim b = Bajty(dl)
                    Select Case typ
                        Case &H6D : Return If(dl = 4, BitConverter.ToSingle(b, 0), BitConverter.ToDouble(b, 0))
                        Case &H6F : Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToInt32(b, 4) * 10 / 3)
                        Case &H6A, &H6C
                            Dim w = New Numerics.BigInteger(b.Skip(1).Concat({CByte(0)}).ToArray)
                            Return CDbl(w) / 10 ^ skala * If(b(0) = 1, 1, -1)
                        Case Else : Return If(dl = 1, CLng(b(0)), If(dl = 2, CLng(BitConverter.ToInt16(b, 0)), If(dl = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                    End Select
                Case Else
                    ' SQL Server accepts further parameter types such as VARCHAR or DATETIME2.
                    ' Here any other type throws, and the handler in Obsluz then closes the
                    ' connection without sending an error token.
                    Throw New NotSupportedException("TDS type " & typ)
            End Select
        End Function
    End Class
End Class
