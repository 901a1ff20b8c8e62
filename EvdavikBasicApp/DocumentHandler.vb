' Drives the New, Open, Save and Save As commands for a single current document, moving it between
' files and the shared CurrentDocument holder through a pluggable IDocumentStreamer. Commands ask
' CanDiscard before replacing unsaved work. They resolve a FileType from the dialog's filter index
' or the file extension, let that type create an IBaseStream, and hand the stream to the streamer
' for reading or writing. When lockfile is set, the stream of the loaded or saved file is kept in
' m_stream between operations, and later saves reuse it. Objects backed by settings supply the
' autosave timing and the recent-files list, and their events call back into this handler;
' DocumentStreamer is a base streamer that stores documents as XML.
Imports Evdavik.BaseData
Imports Evdavik.GlobalRes
Imports System.IO
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' The document and its file name, type and unsaved flag live in the CurrentDocument passed in,
''' which this class updates after each load, save or new.
''' </summary>
Public Class DocumentHandler
    Dim m_filehandling As FileHandlingOptions
    Dim m_FileTypes As List(Of FileType)
    Dim m_DefaultExtension As String
    Dim m_DefaultFilename As String
    Dim m_DocumentStreamer As IDocumentStreamer
    Dim m_CurrentDocument As CurrentDocument
    Dim m_MainWindow As IMainWindow
    Dim m_recentfiles As RecentFileList
    ''' <summary>
    ''' When True, CanDiscard treats the document as unsaved even when IsUnsaved is False.
    ''' </summary>
    Dim m_AlwaysDirty As Boolean
    ''' <summary>
    ''' Raised by PrepareSaveDocument before every DoFileSave; a handler sets Cancel to stop the
    ''' write.
    ''' </summary>
    Public Event PrepareSave(ByVal sender As Object, ByVal e As CancelEventArgs)


    ''' <summary>
    ''' Both names are required, and an extension given without a dot is normalised, so "dat"
    ''' becomes ".dat". The default file type built here uses that extension, and FindFileType
    ''' relies on it as its fallback type.
    ''' </summary>
    Public Sub New(ByVal DefaultFilename As String, ByVal DefaultExtension As String, ByVal DocumentStreamer As IDocumentStreamer, ByVal current As CurrentDocument, ByVal mw As IMainWindow, ByVal appname As String)
        If String.IsNullOrEmpty(DefaultFilename) Then Throw New ArgumentException("DefaultFilename is null")
        If String.IsNullOrEmpty(DefaultExtension) Then Throw New ArgumentException("DefaultExtension is null")
        m_DefaultFilename = DefaultFilename
        m_MainWindow = mw
        m_CurrentDocument = current
        If Not DefaultExtension.StartsWith(".") Then DefaultExtension = "." & DefaultExtension
        m_DefaultExtension = DefaultExtension
        m_DocumentStreamer = DocumentStreamer
        m_lockfile = False
        ' Registered first, so it comes before any type added later in the filter lists.
        Me.AddFileType(New PlainFileType(appname & " " & Localized.Strings.Item("Files"), DefaultExtension, False))
        ' Lets file names that the document reports reach the recent-files list through
        ' OnDocumentInfoChanged.
        AddHandler m_CurrentDocument.DocumentInfoChanged, AddressOf Me.OnDocumentInfoChanged
    End Sub


    Public Overridable ReadOnly Property FileHandling() As FileHandlingOptions
        Get
            ' Loaded lazily from application settings; when no stored object exists, a new one is
            ' created and written back to the setting. The autosave event is wired once, on first
            ' access.
            If m_filehandling Is Nothing Then
                m_filehandling = CType(Evdavik.GlobalRes.My.Settings.Item(FileHandlingOptions.DefaultSettingsName), FileHandlingOptions)
                If m_filehandling Is Nothing Then m_filehandling = New FileHandlingOptions : Evdavik.GlobalRes.My.Settings.Item(FileHandlingOptions.DefaultSettingsName) = m_filehandling
                AddHandler m_filehandling.FileAutoSave, AddressOf Me.OnFileAutoSave
            End If
            Return m_filehandling
        End Get
    End Property

    Public ReadOnly Property DefaultFilename() As String
        Get
            Return m_DefaultFilename
        End Get
    End Property
    Public Property AlwaysDirty() As Boolean
        Get
            Return m_AlwaysDirty
        End Get
        Set(ByVal value As Boolean)
            m_AlwaysDirty = value
        End Set
    End Property
    Public ReadOnly Property DefaultExtension() As String
        Get
            Return m_DefaultExtension
        End Get
    End Property

    ''' <summary>
    ''' Returns the new count, which is the one-based position of the added type among the
    ''' registered ones.
    ''' </summary>
    Public Function AddFileType(ByVal f As FileType) As Integer
        If m_FileTypes Is Nothing Then m_FileTypes = New List(Of FileType)
        m_FileTypes.Add(f)
        Return m_FileTypes.Count
    End Function

    ''' <summary>
    ''' When True, the stream of the current file stays referenced in m_stream between operations
    ''' rather than being released after each load or save.
    ''' </summary>
    Dim m_lockfile As Boolean
    Public Property lockfile() As Boolean
        Get
            Return m_lockfile
        End Get
        Set(ByVal value As Boolean)
            m_lockfile = value
        End Set
    End Property

    ''' <summary>
    ''' Set only in the lockfile paths of DoFileOpen, DoStreamOpen and DoFileSave, and cleared by
    ''' CmdFileNew and OnExit.
    ''' </summary>
    Dim m_stream As IBaseStream
    Public ReadOnly Property BaseStream() As IBaseStream
        Get
            Return m_stream
        End Get
    End Property

    ''' <summary>
    ''' Compares the extension with each registered type, ignoring case; when several types match,
    ''' the last one wins. An empty name is matched against the default extension, and an unmatched
    ''' one falls back to the default type, so "notes.XYZ" with no ".xyz" type yields the default
    ''' type. Only types added with AddFileType are searched, so the generic type is never returned.
    ''' As a side effect, CurrentFileType is filled in when it is still Nothing.
    ''' </summary>
    Public Function FindFileType(ByVal filename As String) As FileType
        Dim found As FileType = Nothing
        Dim standard As FileType = Nothing
        For Each f As FileType In m_FileTypes
            Dim extension As String
            If String.IsNullOrEmpty(filename) Then
                extension = DefaultExtension
            Else
                extension = Path.GetExtension(filename)
            End If
            If String.Compare(extension, f.Extension, True) = 0 Then found = f
            If String.Compare(DefaultExtension, f.Extension, True) = 0 Then standard = f
        Next
        Debug.Assert(standard IsNot Nothing)
        If m_CurrentDocument.CurrentFileType Is Nothing Then m_CurrentDocument.CurrentFileType = standard
        If found Is Nothing Then Return standard
        Return found
    End Function

    ''' <summary>
    ''' The held stream is closed only after CanDiscard agrees, so a cancelled New keeps it; an
    ''' exception is reported rather than thrown.
    ''' </summary>
    Public Sub CmdFileNew()
        Try
            If CanDiscard() Then
                If m_stream IsNot Nothing Then
                    m_stream.Close(True)
                    m_stream = Nothing
                End If
                m_MainWindow.BeginWaitCursor()
                DoFileNew()
                m_MainWindow.EndWaitCursor()
            End If
        Catch ex As Exception
            ErrorHandler.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the dialog with every type, read-only ones included, and preselects the current
    ''' type. Returns True only when the user confirms a file.
    ''' </summary>
    Public Function FileOpenDialog(ByVal ofd As OpenFileDialog) As Boolean

        ofd.Filter = FileFilter(True)
        If m_CurrentDocument.CurrentFileType IsNot Nothing Then
            ' FilterIndex is one-based, hence the +1; a type missing from the list gives IndexOf
            ' -1 and so FilterIndex 0.
            ofd.FilterIndex = Array.IndexOf(FileTypes(True), m_CurrentDocument.CurrentFileType) + 1
        End If
        ofd.FileName = ""
        If FileHandling IsNot Nothing Then ofd.InitialDirectory = FileHandling.DefaultPath
        ofd.DefaultExt = DefaultExtension
        ofd.CheckFileExists = True
        ofd.CheckPathExists = True
        ofd.ShowReadOnly = True
        Return (ofd.ShowDialog = DialogResult.OK)

    End Function
    Public Sub CmdFileOpen()
        Try
            If CanDiscard() Then
                Dim ofd As New OpenFileDialog
                If Me.FileOpenDialog(ofd) Then
                    ' The chosen index is mapped back through the same FileTypes(True) list the
                    ' filter was built from. Picking the last, generic entry makes DoFileOpen find
                    ' the type by extension.
                    DoFileOpen(ofd.FileName, ofd.ReadOnlyChecked, Me.FileTypes(True)(ofd.FilterIndex - 1))
                End If
            End If
        Catch ex As Exception
            ErrorHandler.ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Guards CmdFileSave and CmdFileSaveAs against re-entry, such as an autosave tick arriving
    ''' while a save dialog is open.
    ''' </summary>
    Dim saving As Boolean = False
    ''' <summary>
    ''' Returns False at once while another save is running. And binds tighter than OrElse, so Save
    ''' As is used when there is no file yet or the existing file is read-only; otherwise the file
    ''' is written under its current name and type.
    ''' </summary>
    Public Function CmdFileSave() As Boolean
        If saving Then Return False
        saving = True
        Dim res As Boolean = False
        Try
            If m_CurrentDocument.CurrentFileInfo Is Nothing OrElse _
               m_CurrentDocument.CurrentFileInfo.Exists And m_CurrentDocument.CurrentFileInfo.IsReadOnly Then
                res = Me.DoFileSaveAs(Nothing, m_CurrentDocument.CurrentFileType)
            Else
                res = Me.DoFileSave(m_CurrentDocument.CurrentFileInfo.FullName, m_CurrentDocument.CurrentFileType)
            End If
        Catch ex As Exception
            ErrorHandler.ReportError(ex)
        Finally
            saving = False
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Offers the current full name, if any, as the dialog's starting name; errors are reported,
    ''' not thrown.
    ''' </summary>
    Public Sub CmdFileSaveAs()
        If saving Then Exit Sub
        saving = True
        Try
            If m_CurrentDocument.CurrentFileInfo Is Nothing Then
                DoFileSaveAs(Nothing, m_CurrentDocument.CurrentFileType)
            Else
                DoFileSaveAs(m_CurrentDocument.CurrentFileInfo.FullName, m_CurrentDocument.CurrentFileType)
            End If
        Catch ex As Exception
            ErrorHandler.ReportError(ex)
        Finally
            saving = False
        End Try
    End Sub

    ''' <summary>
    ''' Opening the file that is already loaded (names compared without case) only shows a message,
    ''' and with no filename a new document is made. A missing or generic type is resolved from the
    ''' extension.
    ''' </summary>
    Public Sub DoFileOpen(ByVal filename As String, ByVal OpenReadOnly As Boolean, ByVal filetype As FileType)
        If filename IsNot Nothing And filename IsNot String.Empty Then
            If m_CurrentDocument.CurrentFileInfo IsNot Nothing Then
                If String.Compare(m_CurrentDocument.CurrentFileInfo.FullName, filename, True) = 0 Then
                    Message.Str("FileAlreadyOpen")
                    Exit Sub
                End If
            End If
            Dim m As IBaseStream = Nothing

            Try
                m_MainWindow.BeginWaitCursor()
                If filetype Is Nothing OrElse TypeOf filetype Is GenericFileType Then filetype = FindFileType(filename)
                m = filetype.CreateStream(filename, OpenReadOnly, System.IO.FileMode.Open)
                ' The file was not asked for read-only but cannot be written; the user decides,
                ' and Yes loads it anyway.
                If Not OpenReadOnly And Not m.CanWrite Then
                    If Message.Box(String.Format(Localized.Strings.Item("FileOpenReadonly"), filename), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        m.Close(True)
                        m_MainWindow.EndWaitCursor()
                        Exit Sub
                    End If
                End If
                ' The document is read before the lock decision. With lockfile set, the previous
                ' held stream is closed with True, and this one takes its place, closed with False
                ' instead.
                m_CurrentDocument.Document = m_DocumentStreamer.DoFileRead(m.Open(False), m)
                If Not Me.lockfile Then
                    m.Close(True)
                Else
                    If BaseStream IsNot Nothing Then BaseStream.Close(True)
                    m_stream = m
                    m_stream.Close(False)
                End If
                ' Reached only after a successful read, so a failed load never records the file
                ' name or type.
                OnSuccessfullLoad(New IO.FileInfo(filename), filetype)
                m_MainWindow.EndWaitCursor()
            Catch ex As System.IO.IOException
                m_MainWindow.EndWaitCursor()
                m_MainWindow.HideSplash()
                ErrorHandler.ReportError(ex, String.Empty, True)
                Me.DoFileNew()
                If m IsNot Nothing AndAlso Not m_stream Is m Then m.Close(True)
            Catch ex As Exception
                m_MainWindow.EndWaitCursor()
                m_MainWindow.HideSplash()
                ErrorHandler.ReportError(New IO.IOException(String.Format("Lesefehler in Datei {0}", filename), ex))
                Me.DoFileNew()
                If m IsNot Nothing AndAlso Not m_stream Is m Then m.Close(True)
            End Try
        Else
            Me.DoFileNew()
        End If
    End Sub
    ''' <summary>
    ''' Loads from an arbitrary stream wrapped in a MemoryFile; the streamer reads the raw stream,
    ''' while the wrapper serves as the file object. The result is recorded under a placeholder
    ''' FileInfo with a MemoryFileType, and failures recover as in DoFileOpen.
    ''' </summary>
    Public Sub DoStreamOpen(ByVal str As System.IO.Stream)
        Dim mem As IBaseStream = Nothing
        Try
            m_MainWindow.BeginWaitCursor()
            mem = New MemoryFile(str)
            m_CurrentDocument.Document = m_DocumentStreamer.DoFileRead(str, mem)
            If Not Me.lockfile Then
                mem.Close(True)
            Else
                If BaseStream IsNot Nothing Then BaseStream.Close(True)
                m_stream = mem
                m_stream.Close(False)
            End If
            OnSuccessfullLoad(New IO.FileInfo("in memory"), New MemoryFileType)
            m_MainWindow.EndWaitCursor()
        Catch ex As System.IO.IOException
            m_MainWindow.EndWaitCursor()
            m_MainWindow.HideSplash()
            ErrorHandler.ReportError(ex, String.Empty, True)
            Me.DoFileNew()
            If mem IsNot Nothing AndAlso Not m_stream Is mem Then mem.Close(True)
        Catch ex As Exception
            m_MainWindow.EndWaitCursor()
            m_MainWindow.HideSplash()
            ErrorHandler.ReportError(New IO.IOException("Lesefehler in Stream", ex))
            Me.DoFileNew()
            If mem IsNot Nothing AndAlso Not m_stream Is mem Then mem.Close(True)
        End Try
    End Sub

    ''' <summary>
    ''' When a PrepareSave handler cancels, nothing is written and the user is asked about
    ''' discarding the changes. Yes returns True, so callers such as CanDiscard go on as if the
    ''' document were saved; No and Cancel return False.
    ''' </summary>
    Public Overridable Function DoFileSave(ByVal filename As String, ByVal filetype As FileType) As Boolean
        If Not Me.PrepareSaveDocument Then
            Dim d As DialogResult = MessageBox.Show(Localized.Strings.Item("DiscardChanges"), ErrorHandler.ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            Return d = DialogResult.Yes
        End If
        Dim res As Boolean = False
        Dim s As Stream = Nothing
        Dim dest As IBaseStream = Nothing
        Try
            m_MainWindow.BeginWaitCursor()
            ' A missing or generic type is replaced by the type matching the file's extension.
            If filetype Is Nothing OrElse TypeOf filetype Is GenericFileType Then filetype = FindFileType(filename)
            ' The held stream is reused when the target name equals its FileName, a comparison
            ' that respects case. A new target replaces and closes the old held stream only after
            ' proving writable, so a failed create keeps the previous one.
            If lockfile Then
                If m_stream Is Nothing Then
                    dest = filetype.CreateStream(filename, False, FileMode.Create)
                    If Not dest.CanWrite Then
                        dest.Close(True)
                        Message.Box("FileSaveFailed")
                        Return False
                    End If
                    m_stream = dest
                Else
                    If filename = m_stream.FileName Then
                        dest = m_stream
                    Else
                        dest = filetype.CreateStream(filename, False, FileMode.Create)
                        If Not dest.CanWrite Then
                            dest.Close(True)
                            Message.Box("FileSaveFailed")
                            Return False
                        End If
                        m_stream.Close(True)
                        m_stream = dest
                    End If
                End If
                ' Returning here still runs the Finally block, so the wait cursor is ended.
                If Not m_stream.CanSave Then Return False
                s = m_stream.Open(True)
            Else
                ' Without lockfile, every save creates a new stream.
                dest = filetype.CreateStream(filename, False, FileMode.Create)
                s = dest.Open(True)
            End If
            ' The streamer only writes into s; closing it is handled below.
            m_DocumentStreamer.DoFileWrite(m_CurrentDocument.Document, s, filename)
            ' Without lockfile, the written stream is closed and any leftover held stream is
            ' released. With lockfile, the held stream is flushed, its length is cut and it is
            ' closed with False, so it remains the held stream.
            If Not Me.lockfile Then
                s.Close()
                If BaseStream IsNot Nothing Then BaseStream.Close(True)
            Else
                s.Flush()
                BaseStream.CutLength()
                BaseStream.Close(False)
            End If
            ' Marks the document saved once the stream is finished, so a failing close leaves it unsaved.
            OnSuccessfullSave(New FileInfo(filename), filetype)
            res = True
        Catch ex As Exception
            m_MainWindow.EndWaitCursor()
            m_MainWindow.HideSplash()
            ' The failure is wrapped in an IOException whose message is the file name.
            ErrorHandler.ReportError(New IO.IOException(filename, ex))
            ' Without lockfile the stream opened for writing is closed after a failure as well; a
            ' close that fails again (a full disk) has been reported above. Such a close (an
            ' encrypted stream's final block) may leave the file open, so the file is closed too.
            If Not lockfile AndAlso s IsNot Nothing Then
                Try
                    s.Close()
                Catch
                End Try
            End If
            If Not lockfile AndAlso dest IsNot Nothing Then
                Try
                    dest.Close(True)
                Catch
                End Try
            End If
        Finally
            m_MainWindow.EndWaitCursor()
        End Try
        Return res
    End Function

    ''' <summary>
    ''' A filename of Nothing equals "" in Visual Basic, so both start the dialog at
    ''' DefaultFilename. Otherwise the extension is stripped, so "C:\docs\plan.old" becomes
    ''' "C:\docs\plan", and AddExtension lets the dialog append one again. Only writable types are
    ''' offered, and the chosen index maps back through FileTypes(False).
    ''' </summary>
    Public Function DoFileSaveAs(ByVal filename As String, ByVal filetype As FileType) As Boolean
        Dim sfd As New SaveFileDialog
        sfd.Filter = FileFilter(False)
        sfd.AddExtension = True
        If filetype Is Nothing Then filetype = FindFileType(filename)
        If filetype IsNot Nothing Then sfd.FilterIndex = Array.IndexOf(FileTypes(False), filetype) + 1
        sfd.DefaultExt = DefaultExtension
        If FileHandling IsNot Nothing Then sfd.InitialDirectory = FileHandling.DefaultPath
        If filename = "" Then
            sfd.FileName = DefaultFilename
        Else
            sfd.FileName = Path.Combine(Path.GetDirectoryName(filename), Path.GetFileNameWithoutExtension(filename))
        End If
        Dim res As DialogResult = sfd.ShowDialog()
        If res = DialogResult.OK Then
            ' DoFileSave already records the name and type on success; the same values are
            ' recorded again here.
            If DoFileSave(sfd.FileName, FileTypes(False)(sfd.FilterIndex - 1)) Then
                OnSuccessfullSave(New FileInfo(sfd.FileName), FileTypes(False)(sfd.FilterIndex - 1))
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns False when any PrepareSave handler set Cancel; with no handlers it returns True.
    ''' </summary>
    Public Overridable Function PrepareSaveDocument() As Boolean
        Dim C As New CancelEventArgs
        C.Cancel = False
        RaiseEvent PrepareSave(Me, C)
        Return Not C.Cancel
    End Function
    ''' <summary>
    ''' Returns True when the current document may be replaced. A dirty document with autosave off,
    ''' or with no file yet, prompts Yes/No/Cancel: Cancel keeps it, No discards it, and Yes
    ''' proceeds only if the save succeeds. With autosave on and an existing file, it is saved
    ''' without asking.
    ''' </summary>
    Public Overridable Function CanDiscard() As Boolean
        If m_CurrentDocument.IsUnsaved Or AlwaysDirty Then
            Dim res As DialogResult
            If FileHandling.AutoSave = 0 Or m_CurrentDocument.CurrentFileInfo Is Nothing Then
                res = Message.Box(Localized.Strings.Item("SaveChanges"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If res = DialogResult.Cancel Then Return False
            Else
                res = DialogResult.Yes
            End If
            If res = DialogResult.Yes Then Return Me.CmdFileSave()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Releases the stream held in lockfile mode.
    ''' </summary>
    Public Overridable Sub OnExit()
        If m_stream IsNot Nothing Then
            m_stream.Close(True)
            m_stream = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Created on first use and then reused, so the entry that FileTypes appends is the same object
    ''' on every call.
    ''' </summary>
    Dim m_generic As GenericFileType
    Public ReadOnly Property GenericFileType() As GenericFileType
        Get
            If m_generic Is Nothing Then
                m_generic = New GenericFileType
            End If
            Return m_generic
        End Get
    End Property
    ''' <summary>
    ''' Lists registered types in the order added, skipping read-only ones unless IncludeReadonly is
    ''' True, and always appends the generic type last. With type A and read-only type B, Save As
    ''' sees A and generic, while Open sees A, B and generic.
    ''' </summary>
    Public Overridable Function FileTypes(ByVal IncludeReadonly As Boolean) As FileType()
        Dim res As New List(Of FileType)
        For Each ft As FileType In m_FileTypes
            If Not ft.IsReadOnly Or IncludeReadonly Then
                res.Add(ft)
            End If
        Next
        res.Add(Me.GenericFileType)
        Return res.ToArray
    End Function

    ''' <summary>
    ''' Joins each type's filter string with "|" in FileTypes order, so dialog filter indices line
    ''' up with that array.
    ''' </summary>
    Public Overridable Function FileFilter(ByVal IncludeReadOnly As Boolean) As String
        Dim res As New List(Of String)
        For Each ft As FileType In FileTypes(IncludeReadOnly)
            res.Add(ft.FilterString())
        Next
        Return String.Join("|", res.ToArray)
    End Function
    ''' <summary>
    ''' Wired to the recent-files FileClick event; the file opens writable, with its type found by
    ''' extension.
    ''' </summary>
    Public Sub OnMRUClick(ByVal filename As String)
        If CanDiscard() Then DoFileOpen(filename, False, Nothing)
    End Sub
    Public Overridable ReadOnly Property AutoSaveDocument() As Boolean
        Get
            If FileHandling Is Nothing Then Return False
            Return FileHandling.AutoSave > 0
        End Get
    End Property


    Public Overridable ReadOnly Property SaveOnExit() As Boolean
        Get
            If FileHandling Is Nothing Then Return False
            Return FileHandling.SaveOnExit
        End Get
    End Property
    ''' <summary>
    ''' Called on each autosave tick; only a document flagged unsaved is saved, and AlwaysDirty is
    ''' not considered here.
    ''' </summary>
    Protected Overridable Sub OnFileAutoSave()
        If m_CurrentDocument.IsUnsaved Then CmdFileSave()
    End Sub


    Public Overridable Sub OnSuccessfullLoad(ByVal filename As FileInfo, ByVal FileType As FileType)
        m_CurrentDocument.CurrentFileInfo = filename
        m_CurrentDocument.CurrentFileType = FileType
        m_CurrentDocument.IsUnsaved = False
    End Sub
    Public Overridable Sub OnSuccessfullSave(ByVal filename As FileInfo, ByVal FileType As FileType)
        m_CurrentDocument.CurrentFileInfo = filename
        m_CurrentDocument.CurrentFileType = FileType
        m_CurrentDocument.IsUnsaved = False
    End Sub


    ''' <summary>
    ''' Replaces the document with a fresh one from the streamer and clears the file name;
    ''' CurrentFileType keeps its value.
    ''' </summary>
    Protected Sub DoFileNew()
        m_CurrentDocument.Document = m_DocumentStreamer.DoFileNew()
        m_CurrentDocument.CurrentFileInfo = Nothing
        m_CurrentDocument.IsUnsaved = False
        m_CurrentDocument.IsReadonly = False
    End Sub

    ''' <summary>
    ''' Only the first argument is used. With no arguments, the most recent file is reopened if
    ''' ReOpenOnStart is set; otherwise a new document is made.
    ''' </summary>
    Public Sub ProcessCommandline(ByVal args() As String)
        Try
            If args.Length = 0 Then
                If FileHandling.ReOpenOnStart AndAlso (Not recentfiles.MostRecent Is Nothing) Then
                    Me.DoFileOpen(recentfiles.MostRecent, False, Nothing)
                Else
                    Me.DoFileOpen(Nothing, False, Nothing)
                End If
            Else
                Me.DoFileOpen(args(0), False, Nothing)
            End If
            ' When no file ended up loaded, the info-changed notification is raised by hand so
            ' listeners still see the initial state.
            If m_CurrentDocument.CurrentFileInfo Is Nothing Then m_CurrentDocument.OnDocumentInfoChanged()
        Catch ex As Exception
            ErrorHandler.ReportError(ex, String.Empty, True)
        End Try
    End Sub
    ''' <summary>
    ''' Loaded lazily from settings, like FileHandling, and its FileClick event is wired once to
    ''' OnMRUClick.
    ''' </summary>
    Public Overridable ReadOnly Property recentfiles() As RecentFileList
        Get
            If m_recentfiles Is Nothing Then
                m_recentfiles = CType(Evdavik.GlobalRes.My.Settings.Item(RecentFileList.DefaultSettingsName), RecentFileList)
                If m_recentfiles Is Nothing Then m_recentfiles = New RecentFileList : Evdavik.GlobalRes.My.Settings.Item(RecentFileList.DefaultSettingsName) = m_recentfiles
                AddHandler m_recentfiles.FileClick, AddressOf Me.OnMRUClick
            End If
            Return m_recentfiles
        End Get
    End Property

    ''' <summary>
    ''' Adds the reported file's full path to the recent-files list; reports without a FileInfo are
    ''' ignored.
    ''' </summary>
    Protected Sub OnDocumentInfoChanged(ByVal sender As IDocumentInformation)
        If sender.FileInfo IsNot Nothing And recentfiles IsNot Nothing Then
            recentfiles.AddFile(sender.FileInfo.FullName)
        End If
    End Sub
End Class
''' <summary>
''' Subclasses can change the document created through CreateDocument, but DoFileRead and
''' DoFileWrite cast it to XMLBasedDocument.
''' </summary>
Public MustInherit Class DocumentStreamer
    Implements IDocumentStreamer
    Public Overridable Sub DoFileWrite(ByVal document As Object, ByVal str As System.IO.Stream, ByVal filename As String) Implements IDocumentStreamer.DoFileWrite
        Dim doc As XMLBasedDocument = CType(document, XMLBasedDocument)

        ' A document without XML gets an empty one with a single root element before SaveData
        ' copies its data into it.
        If doc.XmlDocument Is Nothing Then
            doc.XmlDocument = New System.Xml.XmlDocument
            doc.XmlDocument.AppendChild(doc.XmlDocument.CreateElement(("Unternehmen")))
        End If

        doc.SaveData()
        ' Writes indented XML straight into the caller's stream, with Nothing as the encoding; the
        ' stream is left open for the caller.
        Dim x As New System.Xml.XmlTextWriter(str, Nothing) With {.Formatting = System.Xml.Formatting.Indented}
        doc.XmlDocument.Save(x)
    End Sub
    Protected Overridable Function CreateDocument() As IDocument
        Return New XMLBasedDocument(Documents.Template)
    End Function
    Public Overridable Function DoFileNew() As Object Implements IDocumentStreamer.DoFileNew
        Return CreateDocument()
    End Function
    ''' <summary>
    ''' Builds a document from the template, loads the XML from the stream under the file's name,
    ''' then LoadData fills the document from that XML.
    ''' </summary>
    Public Overridable Function DoFileRead(ByVal str As System.IO.Stream, ByVal file As IBaseStream) As Object Implements IDocumentStreamer.DoFileRead
        Dim doc As IDocument = CreateDocument()
        Dim x As XMLBasedDocument = CType(doc, XMLBasedDocument)
        x.Load(str, file.FileName)
        x.LoadData()
        Return doc
    End Function
End Class
