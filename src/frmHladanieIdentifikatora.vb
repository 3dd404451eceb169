' Searches a list of folder trees for database, XML and settings files whose raw bytes contain a
' given identifier code, then reads a summary description of that identifier from each matching
' file according to its format. Ukaz stores the folders and the code and shows the form modally;
' Load starts the background worker and the status timer. The worker walks each tree recursively,
' reports the current path through ProgressChanged and appends matches to a shared list under a
' lock, while the timer periodically shows the match count and the last path. When the worker
' finishes it marks the search done and closes the form, so Ukaz returns the collected list;
' closing earlier asks for confirmation and cancels the worker.
Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Xml
Imports System.Collections.ObjectModel

Public Class frmHladanieIdentifikatora
    ''' <summary>
    ''' Guards _najdene_identifikatory, which the worker thread appends to while the timer reads its
    ''' count on the UI thread.
    ''' </summary>
    Private _najdene_identifikatory_synclock As New Object
    Private _najdene_identifikatory As New List(Of claNajdenyIdentifikator)
    Private _zoznam_adresarov_na_hladanie As New List(Of String)
    ''' <summary>
    ''' Also sets the overlap length used by the binary scan; an empty code matches at position 0,
    ''' so any non-empty file of a searched type would count as a match.
    ''' </summary>
    Private _kod_identifikatora_na_hladanie As String
    ''' <summary>
    ''' Set only in RunWorkerCompleted; FormClosing skips the confirmation prompt once it is True.
    ''' </summary>
    Private _hladanie_skoncene As Boolean = False

    Private _text_na_zobrazenie_synclock As New Object
    ''' <summary>
    ''' Last path reported by the worker, stored for the timer to display.
    ''' </summary>
    Private _text_na_zobrazenie As String = ""

    Private Sub btnPrerusit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrerusit.Click
        Close()
    End Sub

    ''' <summary>
    ''' The worker's completion is delivered through the UI message loop, so messages are pumped
    ''' until IsBusy clears; this keeps Ukaz from returning while the worker may still be adding
    ''' results.
    ''' </summary>
    Private Sub Me_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        wrkHladanie.CancelAsync()
        While wrkHladanie.IsBusy
            Application.DoEvents()
        End While
    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' No and Cancel both keep the form open and the search running; only Yes proceeds to
        ' cancel the worker.
        If _hladanie_skoncene = False Then
            If MsgBox("Prerušiť hľadanie identifikátora?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
            wrkHladanie.CancelAsync()
        End If
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Blocks until the form closes and returns whatever was found, which is a partial list if the
    ''' search was cancelled.
    ''' </summary>
    Public Function Ukaz(ByVal zoznamAdresarov As List(Of String), ByVal kodIdentifikatora As String) As List(Of claNajdenyIdentifikator)

        ' A fresh copy, so later changes to the caller's list do not affect the folders the worker
        ' walks.
        _zoznam_adresarov_na_hladanie = New List(Of String)
        _zoznam_adresarov_na_hladanie.AddRange(zoznamAdresarov)
        _kod_identifikatora_na_hladanie = kodIdentifikatora

        ShowDialog()

        ' Returns the form's own list rather than a copy; FormClosed has already waited for the
        ' worker to stop.
        Return _najdene_identifikatory
    End Function

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblPrevereneAdresare.Text = Preloz("Príprava na hľadanie...")
        ' Until the first timer tick this label shows the preparation text; the tick replaces it
        ' with the last reported path, which is empty until the worker reports.
        wrkHladanie.RunWorkerAsync()
        timStatus.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so the add is locked against the timer's read of Count.
    ''' </summary>
    Private Sub VlozSuborMedziNajdeneIdentifikatory(ByVal fname As String, ByVal suhrnnyPopis As String)
        SyncLock _najdene_identifikatory_synclock
            Dim claNajdenyIdent As New claNajdenyIdentifikator
            claNajdenyIdent.NazovSuboru = fname
            claNajdenyIdent.SuhrnnyPopisIdentifikatora = suhrnnyPopis
            _najdene_identifikatory.Add(claNajdenyIdent)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Opens the file through the Jet OLE DB provider and returns the first matching row's
    ''' suhrnny_popis; any failure (open, missing table, query) is swallowed and yields "".
    ''' </summary>
    Private Function ZistiSuhrnnyPopisZMdb(ByVal fname As String, ByVal kodIdentifikatora As String) As String
        Try
            Using conn As OleDb.OleDbConnection = New OleDb.OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};User Id=admin;Password=;", fname))
                conn.Open()

                Try
                    Using cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT suhrnny_popis FROM identifikatory WHERE identifikator=?", conn)
                        ' OLE DB binds "?" placeholders by position, so the parameter name here is
                        ' only a label.
                        cmd.Parameters.AddWithValue("identifikator", kodIdentifikatora)
                        Using r As OleDb.OleDbDataReader = cmd.ExecuteReader()
                            ' Returns on the first row read, so only one row is ever used.
                            While r.Read()
                                Dim suhrnnyPopis As String = ""
                                If r.IsDBNull(0) = False Then
                                    suhrnnyPopis = r.GetValue(0)
                                End If
                                Return suhrnnyPopis
                            End While
                        End Using
                    End Using
                Catch ex As Exception
                End Try
            End Using
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Each Spracuj method follows the same pattern: a cheap byte scan first, then the
    ''' format-specific lookup, and the file is recorded even when the lookup returns "".
    ''' </summary>
    Private Sub SpracujMdb(ByVal wrk As BackgroundWorker, ByVal fname As String)
        On Error Resume Next
        If HladajIdentifikatorBinarne(wrk, fname) = False Then Exit Sub
        Dim suhrnnyPopis As String = ZistiSuhrnnyPopisZMdb(fname, _kod_identifikatora_na_hladanie)
        VlozSuborMedziNajdeneIdentifikatory(fname, suhrnnyPopis)
    End Sub

    ''' <summary>
    ''' Finds, under the root's Identifikatory element, the first child whose Kod equals the code
    ''' ignoring case, and joins its Priezvisko, Meno and Pc as "Priezvisko Meno #Pc", skipping
    ''' missing or empty parts; values "A", none, "12" give "A #12".
    ''' </summary>
    Private Function ZistiSuhrnnyPopisZDkXml(ByVal fname As String, ByVal kodIdentifikatora As String) As String
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.Load(fname)

            ' The root element, not FirstChild, which is the XML declaration when there is one.
            Dim rootElem As XmlNode = xmlDoc.DocumentElement
            Dim identifikatoryElem As XmlNode = rootElem.SelectSingleNode("Identifikatory")
            If IsNothing(identifikatoryElem) = False Then
                For Each identElem As XmlNode In identifikatoryElem.ChildNodes
                    Dim kodElem As XmlNode = identElem.SelectSingleNode("Kod")
                    If IsNothing(kodElem) = False Then
                        ' The third argument makes this a case-insensitive comparison under the
                        ' current culture.
                        If String.Compare(kodElem.InnerText, kodIdentifikatora, True) = 0 Then
                            Dim priezvisko As String = ""
                            Dim meno As String = ""
                            Dim pc As String = ""
                            Dim udajElem As XmlNode

                            udajElem = identElem.SelectSingleNode("Priezvisko")
                            If IsNothing(udajElem) = False Then priezvisko = udajElem.InnerText

                            udajElem = identElem.SelectSingleNode("Meno")
                            If IsNothing(udajElem) = False Then meno = udajElem.InnerText

                            udajElem = identElem.SelectSingleNode("Pc")
                            If IsNothing(udajElem) = False Then pc = udajElem.InnerText

                            Dim b As New StringBuilder
                            If String.IsNullOrEmpty(priezvisko) = False Then b.AppendFormat("{0} ", priezvisko)
                            If String.IsNullOrEmpty(meno) = False Then b.AppendFormat("{0} ", meno)
                            If String.IsNullOrEmpty(pc) = False Then b.AppendFormat("#{0} ", pc)

                            ' Trim drops the trailing space each appended part leaves.
                            Return b.ToString.Trim
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Sub SpracujDkXml(ByVal wrk As BackgroundWorker, ByVal fname As String)
        On Error Resume Next
        If HladajIdentifikatorBinarne(wrk, fname) = False Then Exit Sub
        Dim suhrnnyPopis As String = ZistiSuhrnnyPopisZDkXml(fname, _kod_identifikatora_na_hladanie)
        VlozSuborMedziNajdeneIdentifikatory(fname, suhrnnyPopis)
    End Sub

    ''' <summary>
    ''' Reads the count PocetKlucov from section Inicializacia and checks the entries numbered 1 to
    ''' that count; the first value starting with the code (ordinal, ignoring case) returns the rest
    ''' of it untrimmed, so code "AB1" and value "AB1 text" give " text".
    ''' </summary>
    Private Function ZistiSuhrnnyPopisAzZm(ByVal fname As String, ByVal kodIdentifikatora As String) As String
        Try
            Using subor As New claIniFile1_1(fname)
                Dim pocet_klucov As Integer = subor.IniNumeric("Inicializacia", "PocetKlucov", 0)
                ' A missing or zero count leaves the loop empty and the result "".
                For i As Integer = 1 To pocet_klucov
                    Dim t As String = subor("Inicializacia", i, "")
                    If String.IsNullOrEmpty(t) = False Then
                        If t.StartsWith(kodIdentifikatora, StringComparison.OrdinalIgnoreCase) Then
                            Return t.Substring(kodIdentifikatora.Length)
                        End If
                    End If
                Next
            End Using
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Sub SpracujAzZm(ByVal wrk As BackgroundWorker, ByVal fname As String)
        On Error Resume Next
        If HladajIdentifikatorBinarne(wrk, fname) = False Then Exit Sub
        Dim suhrnnyPopis As String = ZistiSuhrnnyPopisAzZm(fname, _kod_identifikatora_na_hladanie)
        VlozSuborMedziNajdeneIdentifikatory(fname, suhrnnyPopis)
    End Sub

    ''' <summary>
    ''' Attaches the file to LocalDB with Windows authentication and returns the first row's
    ''' suhrnny_popis, or "" on a NULL value, no row, or any error.
    ''' </summary>
    Private Function ZistiSuhrnnyPopisMdf(ByVal fname As String, ByVal kodIdentifikatora As String) As String
        Try
            ' SQL Server's file is attached through SQL Server LocalDB.
            Using conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(String.Format("Data Source=(LocalDB)\MSSQLLocalDB;AttachDbFilename={0};Integrated Security=True;", fname))
                conn.Open()

                Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT suhrnny_popis FROM identifikatory WHERE identifikator=@identifikator", conn)
                    cmd.Parameters.AddWithValue("@identifikator", kodIdentifikatora)
                    Using r As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        If r.Read() AndAlso r.IsDBNull(0) = False Then Return r.GetValue(0)
                    End Using
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Sub SpracujMdf(ByVal wrk As BackgroundWorker, ByVal fname As String)
        On Error Resume Next
        If HladajIdentifikatorBinarne(wrk, fname) = False Then Exit Sub
        Dim suhrnnyPopis As String = ZistiSuhrnnyPopisMdf(fname, _kod_identifikatora_na_hladanie)
        VlozSuborMedziNajdeneIdentifikatory(fname, suhrnnyPopis)
    End Sub

    ''' <summary>
    ''' Reads the file in 100,000-byte chunks decoded as ASCII and searches for the code ignoring
    ''' case; it returns False both when the code is absent and when cancellation is requested, so
    ''' callers skip the file in either case.
    ''' </summary>
    Private Function HladajIdentifikatorBinarne(ByVal wrk As BackgroundWorker, ByVal fname As String) As Boolean
        Dim predchadzajuci_text As String = ""
        ' Read access only, sharing writes, so read-only files and files open in another program
        ' can be scanned.
        Using fs As New FileStream(fname, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            While fs.Position < fs.Length
                If wrk.CancellationPending Then
                    Return False
                End If
                ' A new buffer each pass, so a shortened final chunk never carries into the next
                ' iteration.
                Dim bytes(99999) As Byte
                Dim c = fs.Read(bytes, 0, bytes.Length)
                ' Trims the final partial chunk so unread buffer bytes are not decoded; a
                ' 250,000-byte file reads 100,000, 100,000 and then 50,000 bytes.
                If c < bytes.Length Then ReDim Preserve bytes(c - 1)

                Dim aktualny_text As String = System.Text.Encoding.ASCII.GetString(bytes)
                ' Keeps the last code-length characters of the text already searched before the
                ' new chunk, so a code split across a chunk boundary is still found; with an
                ' 8-character code, 8 old characters precede each new chunk.
                If predchadzajuci_text.Length > _kod_identifikatora_na_hladanie.Length Then
                    predchadzajuci_text = predchadzajuci_text.Substring(predchadzajuci_text.Length - _kod_identifikatora_na_hladanie.Length) + aktualny_text
                Else
                    predchadzajuci_text = predchadzajuci_text + aktualny_text
                End If
                Dim p = predchadzajuci_text.IndexOf(_kod_identifikatora_na_hladanie, StringComparison.InvariantCultureIgnoreCase)
                If p >= 0 Then
                    Return True
                End If
            End While
        End Using
        Return False
    End Function

    ''' <summary>
    ''' On an error such as denied access, On Error Resume Next leaves the result as Nothing, which
    ''' PreverAdresar checks for.
    ''' </summary>
    Private Function ZistiZoznamAdresarov(ByVal adresar As String) As List(Of String)
        On Error Resume Next
        ZistiZoznamAdresarov = My.Computer.FileSystem.GetDirectories(adresar).ToList
    End Function


    ''' <summary>
    ''' Walks depth-first: all subfolders are searched before this folder's own files, and any path
    ''' containing "$recycle.bin" or "Microsoft SQL Server" anywhere, ignoring case, is skipped with
    ''' everything under it.
    ''' </summary>
    Private Sub PreverAdresar(ByVal wrk As BackgroundWorker, ByVal adresar As String)
        On Error Resume Next
        If wrk.CancellationPending Then Exit Sub

        If adresar.IndexOf("$recycle.bin", StringComparison.InvariantCultureIgnoreCase) >= 0 Then Exit Sub
        If adresar.IndexOf("Microsoft SQL Server", StringComparison.InvariantCultureIgnoreCase) >= 0 Then Exit Sub

        Dim zoznam_podadresarov As List(Of String) = ZistiZoznamAdresarov(adresar)
        If IsNothing(zoznam_podadresarov) = False Then
            For Each podadresar As String In zoznam_podadresarov
                PreverAdresar(wrk, podadresar)
                ' Stops the walk right after a subtree returns because of cancellation instead of
                ' starting the next sibling.
                If wrk.CancellationPending Then Exit Sub
            Next
        End If

        ' Shows this folder as current before its files are scanned.
        wrk.ReportProgress(0, adresar)

        Dim zoznam_suborov As ReadOnlyCollection(Of String)
        zoznam_suborov = My.Computer.FileSystem.GetFiles(adresar, FileIO.SearchOption.SearchTopLevelOnly)
        For Each subor As String In zoznam_suborov
            ' Matching is by name ending, so only files ending in ".dk.xml" are read as XML; ".az"
            ' and ".zm" files share one handler.
            If subor.EndsWith(".mdb", StringComparison.InvariantCultureIgnoreCase) Then
                wrk.ReportProgress(0, subor)
                SpracujMdb(wrk, subor)

            ElseIf subor.EndsWith(".mdf", StringComparison.InvariantCultureIgnoreCase) Then
                wrk.ReportProgress(0, subor)
                SpracujMdf(wrk, subor)

            ElseIf subor.EndsWith(".dk.xml", StringComparison.InvariantCultureIgnoreCase) Then
                wrk.ReportProgress(0, subor)
                SpracujDkXml(wrk, subor)

            ElseIf subor.EndsWith(".az", StringComparison.InvariantCultureIgnoreCase) Then
                wrk.ReportProgress(0, subor)
                SpracujAzZm(wrk, subor)

            ElseIf subor.EndsWith(".zm", StringComparison.InvariantCultureIgnoreCase) Then
                wrk.ReportProgress(0, subor)
                SpracujAzZm(wrk, subor)

            Else
                ' Unmatched files report the folder again, so the status line shows the folder
                ' rather than a skipped file.
                wrk.ReportProgress(0, adresar)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and processes the roots in list order, stopping at the first one
    ''' interrupted by cancellation.
    ''' </summary>
    Private Sub wrkHladanie_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles wrkHladanie.DoWork
        For Each adresar As String In _zoznam_adresarov_na_hladanie
            Dim backgWorker As BackgroundWorker = sender
            PreverAdresar(backgWorker, adresar)
            If backgWorker.CancellationPending Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Only stores the path; the timer does the repainting, so frequent reports do not each update
    ''' the label.
    ''' </summary>
    Private Sub wrkHladanie_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles wrkHladanie.ProgressChanged
        SyncLock _text_na_zobrazenie_synclock
            _text_na_zobrazenie = e.UserState
        End SyncLock
    End Sub

    ''' <summary>
    ''' Raised after both normal completion and cancellation; the flag is set before Close so
    ''' FormClosing does not prompt.
    ''' </summary>
    Private Sub wrkHladanie_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles wrkHladanie.RunWorkerCompleted
        _hladanie_skoncene = True
        Close()
    End Sub

    ''' <summary>
    ''' One match: the file path plus the description read from it, which is "" when the lookup
    ''' found nothing or failed.
    ''' </summary>
    Public Class claNajdenyIdentifikator
        Private _nazovSuboru As String
        Private _suhrnnyPopisIdentifikatora As String

        Public Property NazovSuboru As String
            Get
                Return _nazovSuboru
            End Get
            Set(ByVal value As String)
                _nazovSuboru = value
            End Set
        End Property

        Public Property SuhrnnyPopisIdentifikatora As String
            Get
                Return _suhrnnyPopisIdentifikatora
            End Get
            Set(ByVal value As String)
                _suhrnnyPopisIdentifikatora = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Takes the count and the path under their own locks, then prefixes the count once there are
    ''' matches: 3 matches and path "C:\x" show "Nájdené:3  C:\x"; Refresh repaints the label
    ''' immediately.
    ''' </summary>
    Private Sub timStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timStatus.Tick
        Dim najdene_pocet_identifikatorov As Integer
        SyncLock _najdene_identifikatory_synclock
            najdene_pocet_identifikatorov = _najdene_identifikatory.Count
        End SyncLock
        Dim text_na_zobrazenie As String
        SyncLock _text_na_zobrazenie_synclock
            text_na_zobrazenie = _text_na_zobrazenie
        End SyncLock
        If najdene_pocet_identifikatorov > 0 Then
            text_na_zobrazenie = String.Format("Nájdené:{0}  {1}", najdene_pocet_identifikatorov, text_na_zobrazenie)
        End If
        Me.lblPrevereneAdresare.Text = text_na_zobrazenie
        Me.lblPrevereneAdresare.Refresh()
    End Sub
End Class
