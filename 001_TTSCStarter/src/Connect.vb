' Connects to Word as a COM add-in that starts and stops a companion TTSC program and remembers
' each document's cursor position between sessions. Settings are read and written through
' GetSetting/SaveSetting under the application name held in strTTSC513. Startup loads the bookmark
' DataSet from the user's XML file and may start TTSC. Document open, save and close handlers
' restore or store positions in that DataSet. Shutdown prunes old rows, writes the file back, and
' may turn off add-in autoload or kill TTSC. Any failure while handling bookmarks or autostart
' sets the matching setting to "False", so later sessions skip that feature.
Imports System
Imports Extensibility
Imports System.Runtime.InteropServices

Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft
Imports Microsoft.Win32
Imports System.Data
Imports System.Diagnostics
Imports System.Windows.Forms

<GuidAttribute("C0A624BE-A9C1-42E1-A14F-6A9B512E15C5"), ProgIdAttribute("TTSCStarter.Connect")> _
Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

    Private applicationObject As Object
    Private addInInstance As Object
    ''' <summary>
    ''' Word application whose Selection is read and moved; SaveBookmark and RestoreBookmark call
    ''' Activate first so that Selection belongs to the document being handled.
    ''' </summary>
    Public WordGlobal_definst As Word.Application
    ''' <summary>
    ''' Holds the bookmark rows in memory; its tables come from Bookmarks.xsd, loaded at startup,
    ''' and every change is written back to "&lt;MyDocuments&gt;\&lt;UserName&gt; bookmarks.xml".
    ''' </summary>
    Private ds As New DataSet("BookMarks")
    ''' <summary>
    ''' Set only after TTSC has been started, so RunTTSC launches it at most once per Word session.
    ''' </summary>
    Private blnAtLeastOneDocOpened As Boolean = False
    ''' <summary>
    ''' Used both as the settings application name and as the process name matched when TTSC is
    ''' killed at shutdown.
    ''' </summary>
    Const strTTSC513 As String = "TTSC 5.13"
    Private Sub Connect_BeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        ' An empty AssemblyPath means TTSC is not configured, so the add-in does nothing at
        ' shutdown.
        If GetSetting(strTTSC513, "Settings", "AssemblyPath", "") = "" Then Exit Sub
        Dim exp As System.Exception
        If CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) Then
            ' Old rows are pruned before writing, so the saved file holds only entries newer than
            ' BookmarksDeltaTime.
            CleanBookmarks()
            Try
                ds.WriteXml(My.Computer.FileSystem.SpecialDirectories.MyDocuments & _
                            "\" & SystemInformation.UserName & " bookmarks.xml")
            Catch exp
                MsgBox("Не удалось сохранить закладки для данного пользователя" & vbCrLf & vbCrLf & _
                    exp.Message & vbCrLf & vbCrLf & _
                    "Функция использования закладок отключена", MsgBoxStyle.Exclamation)
                ' A failed write disables bookmarks for all later sessions, and that also feeds
                ' the autoload check below.
                SaveSetting(strTTSC513, "Settings", "Bookmarks", "False")
            End Try
        End If

        'Отменяем автозагрузку и выходим
        If CBool(GetSetting(strTTSC513, "Settings", "AutoLoadUnload", "False")) = False And CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) = False Then
            Try
                Dim dataKey As Microsoft.Win32.RegistryKey

                dataKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey _
                ("Software\\Microsoft\\Office\\Word\\Addins\\TTSCStarter.Connect", True)
                dataKey.SetValue("LoadBehavior", 0)
                dataKey.Close()
            Catch exp
                MsgBox("Не удалось отменить автозагрузку надстройки" & vbCrLf & vbCrLf & _
                exp.Message & vbCrLf & vbCrLf & _
                "Попытка отмены автозагрузки была вызвана отсутствием необходимости в работе надстройки", MsgBoxStyle.Exclamation)
            End Try
        End If

        ' TTSC is killed only if this add-in is in charge of its lifetime.
        If CBool(GetSetting(strTTSC513, "Settings", "AutoLoadUnload", "False")) = False Then Exit Sub

        'Выгружаем TTSC
        Dim ps As Process
        Dim aProcesses() As System.Diagnostics.Process
        Try
            aProcesses = System.Diagnostics.Process.GetProcesses()
            For Each ps In aProcesses
                ' Every running process with this exact name is killed, not only the one RunTTSC
                ' started.
                If ps.ProcessName = strTTSC513 Then ps.Kill()
            Next
        Catch exp
            MsgBox("Не удалось произвести выгрузку TTSC" & vbCrLf & vbCrLf & _
                exp.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Private Sub Connect_AddInsUpdate(ByRef Custom As Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub
    Private Sub Connect_startup(ByRef Custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        Dim exp As System.Exception
        ' The add-in stays idle until AssemblyPath is configured.
        If GetSetting(strTTSC513, "Settings", "AssemblyPath", "") = "" Then Exit Sub
        Try
            Dim appMain As Microsoft.Office.Interop.Word.Document
            ' Reading ActiveDocument raises an error when Word has no open document; the empty
            ' Catch then skips RunTTSC, leaving the launch to NewDocOpened.
            appMain = WordGlobal_definst.ActiveDocument
            System.Windows.Forms.Application.DoEvents()
            If blnAtLeastOneDocOpened = False Then RunTTSC()
        Catch exp
        End Try
        'загрузка закладок
        Try
            ' Clearing first makes a repeated startup reload the file instead of adding rows to
            ' the old ones.
            ds.Clear()
            ' The schema has to be read before the data, because it defines the tables and columns
            ' that ReadXml fills and that the other methods index by name.
            ds.ReadXmlSchema(GetSetting(strTTSC513, "Settings", "AssemblyPath", "") & "\Bookmarks.xsd")
            Try
                ds.ReadXml(My.Computer.FileSystem.SpecialDirectories.MyDocuments & _
                           "\" & SystemInformation.UserName & " bookmarks.xml")
            Catch fnfExp As System.IO.FileNotFoundException
                Try
                    ' On a first run the file does not exist yet, so an empty one is written from
                    ' the schema-shaped DataSet.
                    ds.WriteXml(My.Computer.FileSystem.SpecialDirectories.MyDocuments & _
                                "\" & SystemInformation.UserName & " bookmarks.xml")
                Catch exp
                    If CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) Then MsgBox("Не удалось создать файл базы данных закладок для данного пользователя" & vbCrLf & vbCrLf & _
                        exp.Message & vbCrLf & vbCrLf & _
                        "Функция использования закладок отключена", MsgBoxStyle.Exclamation)
                    SaveSetting(strTTSC513, "Settings", "Bookmarks", "False")
                End Try
            Catch exp
                If CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) Then MsgBox("Не удалось прочесть файл базы данных закладок для данного пользователя" & vbCrLf & vbCrLf & _
                    exp.Message & vbCrLf & vbCrLf & _
                    "Функция использования закладок отключена", MsgBoxStyle.Exclamation)
                SaveSetting(strTTSC513, "Settings", "Bookmarks", "False")
            End Try
            ' Marks the loaded rows as unchanged, so only later edits count as changes.
            ds.AcceptChanges()
        Catch exp
            If CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) Then MsgBox("Не удалось загрузить закладки для данного пользователя" & vbCrLf & vbCrLf & _
                exp.Message & vbCrLf & vbCrLf & _
                "Функция использования закладок отключена", MsgBoxStyle.Exclamation)
            SaveSetting(strTTSC513, "Settings", "Bookmarks", "False")
        End Try
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Connect_Disconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef Custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    End Sub
    Private Sub SaveBookmark(ByVal docDoc As Word.Document)
        If CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) = False Then Exit Sub
        ' Skips templates whose name ends in "dot".
        If Not InStr(docDoc.FullName, ".") = 0 And LCase(Microsoft.VisualBasic.Right(docDoc.FullName, 3)) = "dot" Then Exit Sub
        ' Mid from Length-3 covers four-letter extensions: for "C:\a.dotx" (length 9) it takes
        ' characters 6 to 8, "dot", so .dotx and .dotm are skipped too.
        If Not InStr(docDoc.FullName, ".") = 0 And LCase(Microsoft.VisualBasic.Mid(docDoc.FullName, docDoc.FullName.Length - 3, 3)) = "dot" Then Exit Sub
        Dim exp As System.Exception
        Try
            ' A position is stored only when the document has no unsaved changes.
            If docDoc.Saved = False Then Exit Sub
            ' An empty Path means the document has never been saved to disk, so it has no stable
            ' name to key on.
            If docDoc.Path = "" Then Exit Sub
            ' Activation makes WordGlobal_definst.Selection refer to this document before its
            ' Start is read.
            docDoc.Activate()
            Dim strDocumentFullName As String
            strDocumentFullName = docDoc.FullName
            Dim bmtBookmarkTable As DataTable
            Dim bmrBookmarkRow As DataRow
            For Each bmtBookmarkTable In ds.Tables
                For Each bmrBookmarkRow In bmtBookmarkTable.Rows
                    ' Documents are matched by exact full path, so the same file opened through a
                    ' different path gets a separate row.
                    If bmrBookmarkRow("Document").ToString = strDocumentFullName Then
                        bmrBookmarkRow("CursorPosition") = WordGlobal_definst.Selection.Start
                        bmrBookmarkRow("LastOpen") = Now()
                        ds.AcceptChanges()
                        ds.WriteXml(My.Computer.FileSystem.SpecialDirectories.MyDocuments & _
                                    "\" & SystemInformation.UserName & " bookmarks.xml")
                        ' Returns after the first match, so a duplicate row for the same path is
                        ' never updated.
                        Exit Sub
                    End If
                Next bmrBookmarkRow
            Next

            ' Values are placed by position and must follow the column order from the schema:
            ' Document, CursorPosition, LastOpen.
            ds.Tables("BookmarkedDocuments").Rows.Add( _
                New Object() {strDocumentFullName, _
                WordGlobal_definst.Selection.Start, _
                Now()})
            ds.AcceptChanges()
            ds.WriteXml(My.Computer.FileSystem.SpecialDirectories.MyDocuments & _
                        "\" & SystemInformation.UserName & " bookmarks.xml")
        Catch exp
            MsgBox(exp.Message & vbCrLf & vbCrLf & _
                "Не удалось сохранить позицию курсора для данного документа: " & docDoc.FullName & vbCrLf & vbCrLf & _
                "Возможно нормальное продолжение работы", MsgBoxStyle.Information)
        End Try
    End Sub
    Private Sub NewDocOpened(ByVal docDoc As Word.Document)
        ' The position is restored before TTSC is started.
        RestoreBookmark(docDoc)
        System.Windows.Forms.Application.DoEvents()
        RunTTSC()
    End Sub
    Private Sub NewDocClosed(ByVal docDoc As Word.Document, ByRef blnCancel As Boolean)
        SaveBookmark(docDoc)
    End Sub
    Private Sub NewDocSaved(ByVal docDoc As Word.Document, ByRef blnSaveAsUI As Boolean, ByRef blnCancel As Boolean)
        SaveBookmark(docDoc)
    End Sub
    Private Sub RestoreBookmark(ByVal docDoc As Word.Document)
        If CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) = False Then Exit Sub
        Dim strDocumentFullName As String
        Try
            strDocumentFullName = docDoc.FullName
            Dim bmtBookmarkTable As DataTable
            Dim bmrBookmarkRow As DataRow
            For Each bmtBookmarkTable In ds.Tables
                For Each bmrBookmarkRow In bmtBookmarkTable.Rows
                    If bmrBookmarkRow("Document").ToString = strDocumentFullName Then
                        docDoc.Activate()
                        ' The stored value is a character offset, so an edit outside Word can
                        ' leave it pointing at different text or beyond the end, which lands in
                        ' the Catch.
                        WordGlobal_definst.Selection.Start = _
                            CInt(bmrBookmarkRow("CursorPosition"))
                        ' A relative GoTo of zero lines moves the cursor to the start of the line
                        ' that holds the restored offset.
                        WordGlobal_definst.Selection.GoTo(Word.WdGoToItem.wdGoToLine, Word.WdGoToDirection.wdGoToRelative, 0)
                        Exit Sub
                    End If
                Next bmrBookmarkRow
            Next bmtBookmarkTable
        Catch exp As SystemException
            MsgBox(exp.Message & vbCrLf & vbCrLf & _
                "Не удалось восстановить позицию курсора для данного документа: " & docDoc.FullName & vbCrLf & vbCrLf & _
                "Возможно нормальное продолжение работы", MsgBoxStyle.Information)
        End Try
    End Sub
    Private Sub RunTTSC()
        If blnAtLeastOneDocOpened = True Then Exit Sub
        If GetSetting(strTTSC513, "Settings", "AssemblyPath", "") = "" Then Exit Sub
        ' TTSC is started only when AutoLoadUnload is "True"; its default is "False".
        If CBool(GetSetting(strTTSC513, "Settings", "AutoLoadUnload", "False")) = False Then Exit Sub
        Dim exp As System.Exception
        Try
            Dim pinfo As New ProcessStartInfo(GetSetting(strTTSC513, "Settings", "AssemblyExePath", ""))
            pinfo.WindowStyle = ProcessWindowStyle.Normal
            Process.Start(pinfo)
            blnAtLeastOneDocOpened = True
            System.Windows.Forms.Application.DoEvents()
        Catch exp
            MsgBox("Не удалось произвести загрузку TTSC" & vbCrLf & vbCrLf & _
                exp.Message & vbCrLf & vbCrLf & _
                "Функция автозапуска отключена", MsgBoxStyle.Exclamation)
            ' A launch failure turns autostart off for good, which also stops the shutdown kill.
            SaveSetting(strTTSC513, "Settings", "AutoLoadUnload", "False")
        End Try
    End Sub
    Private Sub CleanBookmarks()
        If CBool(GetSetting(strTTSC513, "Settings", "Bookmarks", "True")) = False Then Exit Sub
        Dim Tbl As DataTable
        Dim curRow As Integer
        Dim lastRow As Integer
        Dim Row As DataRow
        Try
            For Each Tbl In ds.Tables
                lastRow = Tbl.Rows.Count
                For curRow = 0 To lastRow - 1
                    Row = Tbl.Rows(curRow)
                    ' Age is counted in whole calendar days: with the default delta of 30, a row
                    ' last opened 31 days ago is removed, one from 30 days ago is kept.
                    If DateDiff(DateInterval.Day, CDate(Row("LastOpen")), Now) > CDbl(GetSetting(strTTSC513, "Settings", "BookmarksDeltaTime", "30")) Then
                        ds.Tables("BookmarkedDocuments").Rows.Remove(Row)
                        ds.AcceptChanges()
                        ' Removing a row changes the Rows collection under the loop, so the scan
                        ' restarts from the top by recursion, and each call removes at most one
                        ' row.
                        CleanBookmarks()
                        Exit Sub
                    End If
                Next
            Next
            ds.AcceptChanges()
            System.Windows.Forms.Application.DoEvents()
        Catch exp As SystemException
            MsgBox(exp.Message & vbCrLf & vbCrLf & _
                "Не удалось произвести анализ/удаление устаревших записей из базы данных закладок" & vbCrLf & vbCrLf & _
                "Возможно нормальное продолжение работы", MsgBoxStyle.Information)
        End Try
    End Sub
End Class
