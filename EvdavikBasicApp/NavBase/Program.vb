' Program is the application shell that builds the shared services, wires them to the main window
' and drives navigation between form nodes. The constructor registers the single instance, the
' print manager, the current-document tracker, the command agent with its bindings, the navigator
' and help. Init then runs a fixed sequence of overridable hooks, reporting progress through
' StartupStep. Assigning MW binds a PagedFrameWindow to the details panel, navigator and commands.
' Run keeps the message loop alive across exceptions. Navigator events move through
' OnBeforeStackModified and then OnStackModified. Most shared properties go through Instance, so
' the constructor must have run before any of them is read.
Option Explicit On
Option Strict On
Imports Evdavik.BasicApp
Imports Evdavik.BaseData
Imports Evdavik.GlobalRes

Namespace Global.NavBase
    Public Class Program
        Implements Evdavik.BasicApp.IMainWindow

        ''' <summary>
        ''' EndSplash hides and disposes this form and then clears the field, so a second EndSplash
        ''' does nothing.
        ''' </summary>
        Protected splash As Form

        <ExternalSwitch("Application Update Code", Category:="Application")> Public Shared Updatecode As String
        <ExternalSwitch("Online Update", Category:="Application")> Public Shared OnlineUpdate As Boolean
        <ExternalSwitch("Online Lizenzprüfung", Category:="Application")> Public Shared OnlineLicense As Boolean

        ''' <summary>
        ''' Set once in the constructor; the shared properties dereference it and fail if it is read
        ''' before a Program is constructed.
        ''' </summary>
        Public Shared Instance As Program

        Private m_mainwindow As Form
        ''' <summary>
        ''' Counts exceptions that escaped Application.Run over the whole process lifetime; it is
        ''' never reset.
        ''' </summary>
        Protected errorcount As Integer
        Protected m_treebuilder As Evdavik.BasicApp.TreeBuilder
        Protected m_documentstreamer As Evdavik.BasicApp.DocumentStreamer
        Protected m_documenthandler As Evdavik.BasicApp.DocumentHandler
        ''' <summary>
        ''' Holds the open document and its file info; its DocumentInfoChanged and DocumentChanged
        ''' events drive caption updates and tree rebuilds.
        ''' </summary>
        Private m_currentDocument As Evdavik.BasicApp.CurrentDocument
        Protected m_commands As Evdavik.Commands.CommandAgent
        ''' <summary>
        ''' Navigation history; its Current target is taken as the FormNode on screen.
        ''' </summary>
        Protected m_navigator As HistNav.NavigatorStack
        Protected m_printmanager As Evdavik.BasicApp.PrintManager
        Protected m_help As Evdavik.BasicApp.HelpManager

        ''' <summary>
        ''' Handed to TreeBuilder.BuildTree in DoBuildTree.
        ''' </summary>
        Protected Shared NodeResolver As Evdavik.Nodes.NodeResolver
        Protected details As DetailPanel1
        Private heading As NavBase.forms.Heading
        ''' <summary>
        ''' Created lazily by CreateMenuItem and collects every item it makes.
        ''' </summary>
        Protected ExtraMenuItems As List(Of ToolStripMenuItem)

        ''' <summary>
        ''' Order matters: Instance is set before any shared property is read, the print manager
        ''' exists before its methods are bound as commands, and m_commands exists before help adds
        ''' its commands to it. Debug.Assert checks for a second instance only in debug builds.
        ''' </summary>
        Public Sub New()
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(True)
            Debug.Assert(Instance Is Nothing, "only one Program object allowed")
            Instance = Me
            Appname = Application.ProductName

            m_printmanager = New Evdavik.BasicApp.PrintManager

            AddHandler Application.ApplicationExit, AddressOf OnExit

            m_currentDocument = New Evdavik.BasicApp.CurrentDocument

            m_commands = New Evdavik.Commands.CommandAgent
            AddHandler m_commands.CommandException, AddressOf OnCommandException

            ' AddressOf binds to the print manager object that exists right now.
            m_commands.SetCommand("FilePrint", AddressOf m_printmanager.CmdPrint)
            m_commands.SetCommand("FilePrintPreview", AddressOf m_printmanager.CmdPrintPreview)
            m_commands.SetCommand("FilePageSetup", AddressOf m_printmanager.CmdPageSetup)
            m_commands.SetCommand("ExcelExport", AddressOf Evdavik.BasicApp.Export.CmdExcelExport)
            m_commands.SetCommand("EditCopy", AddressOf CmdEditCopy)
            ' The lambdas read DocumentHandler only when the command runs; m_documenthandler is
            ' not assigned in this constructor, so binding its methods here would fail.
            m_commands.SetCommand("FileNew", Sub() DocumentHandler.CmdFileNew())
            m_commands.SetCommand("FileOpen", Sub() DocumentHandler.CmdFileOpen())
            m_commands.SetCommand("FileSave", Sub() DocumentHandler.CmdFileSave())
            m_commands.SetCommand("FileSaveAs", Sub() DocumentHandler.CmdFileSaveAs())
            m_commands.SetCommand("FileExit", AddressOf CmdRequestExit)
            m_commands.SetCommand("Refresh", AddressOf CmdRefresh)
            m_commands.SetCommand("HelpAbout", AddressOf CmdHelpAbout)
            m_commands.SetCommand("EditOptions", Sub() OptionsPageManager.CmdOptions(CurrentDocument))
            AddHandler OptionsPageManager.AddOptions, AddressOf OnAddOptions
            ' Assigned through the property rather than the field, so the Modified and
            ' BeforeModified handlers get attached.
            Navigator = New HistNav.NavigatorStack
            m_help = New Evdavik.BasicApp.HelpManager
            ' Reading helpfile resolves and caches the file path from the configuration at this
            ' point.
            m_help.helpfile = helpfile
            m_help.AddCommands(Commands)
        End Sub

#Region "Properties"
        Public Shared ReadOnly Property CurrentDocument As IDocument
            Get
                ' Casts whatever the tracker holds to IDocument; a different document type throws
                ' here.
                Return CType(Instance.m_currentDocument.Document, IDocument)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDocumentInformation As Evdavik.BasicApp.CurrentDocument
            Get
                Return Instance.m_currentDocument
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDocumentName As String
            Get
                ' Without file info the document has never been saved or loaded, so the
                ' placeholder "unbenannt" is used.
                If CurrentDocumentInformation.CurrentFileInfo Is Nothing Then
                    Return "unbenannt"
                Else
                    Return CurrentDocumentInformation.CurrentFileInfo.Name
                End If
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow As Form
            Get
                Return Instance.MW
            End Get
        End Property

        ''' <summary>
        ''' The setter requires a PagedFrameC.PagedFrameWindow; any other Form passes the assignment
        ''' but throws at the first cast below.
        ''' </summary>
        Public Property MW As Form
            Get
                Return m_mainwindow
            End Get
            Set(ByVal newmw As Form)
                m_mainwindow = newmw
                Evdavik.BasicApp.BaseMainWindow.Window = newmw
                ' StartWindow creates details, which SetDetails needs on the next line.
                StartWindow()
                CType(m_mainwindow, PagedFrameC.PagedFrameWindow).SetDetails(navigationright, details)
                CType(m_mainwindow, PagedFrameC.PagedFrameWindow).Navigator = Navigator
                CType(m_mainwindow, PagedFrameC.PagedFrameWindow).Commands = Commands
                CType(m_mainwindow, PagedFrameC.PagedFrameWindow).Favourites = New HistNav.FavoriteFolder("Lesezeichen")
                AddHandler m_mainwindow.Load, AddressOf OnMainWindowLoad
                AddHandler m_mainwindow.FormClosing, AddressOf OnClosing

                AddHandler m_mainwindow.HelpRequested, AddressOf Help.OnTreeViewHelpRequested
            End Set
        End Property

        ''' <summary>
        ''' With SaveOnExit the document is saved without asking. Otherwise the close is cancelled
        ''' when CanDiscard returns False. On Application.Exit, RequestExit has done so already.
        ''' </summary>
        Protected Shared Sub OnClosing(sender As Object, args As CancelEventArgs)
            ' ApplicationExitCall comes from RequestExit, which has already saved or asked; for
            ' any other close reason the check runs here.
            If CType(args, FormClosingEventArgs).CloseReason = CloseReason.ApplicationExitCall Then Return
            If Instance.DocumentHandler.SaveOnExit Then
                Instance.DocumentHandler.CmdFileSave()
            Else
                args.Cancel = Not Instance.DocumentHandler.CanDiscard()
            End If
        End Sub

        Public ReadOnly Property Treebuilder As Evdavik.BasicApp.TreeBuilder
            Get
                Return m_treebuilder
            End Get
        End Property

        Public Overridable ReadOnly Property TreeView As TreeView
            Get
                ' Same cast as in the MW setter, so this also needs a PagedFrameWindow as main
                ' window.
                Return CType(MainWindow, PagedFrameC.PagedFrameWindow).TreeView1
            End Get
        End Property

        Public ReadOnly Property Help As Evdavik.BasicApp.HelpManager
            Get
                Return m_help
            End Get
        End Property

        Public ReadOnly Property Commands As Evdavik.Commands.CommandAgent
            Get
                Return m_commands
            End Get
        End Property

        Public ReadOnly Property DocumentManager As Evdavik.BasicApp.DocumentStreamer
            Get
                Return m_documentstreamer
            End Get
        End Property

        Public ReadOnly Property OptionsPageManager As Evdavik.BasicApp.OptionsPageManager
            Get
                Return Evdavik.BasicApp.OptionsPageManager.Instance
            End Get
        End Property

        Public ReadOnly Property PrintManager As Evdavik.BasicApp.PrintManager
            Get
                Return m_printmanager
            End Get
        End Property

        Public ReadOnly Property CurrentNode As Evdavik.Nodes.FormNode
            Get
                ' Casts the navigator's current target; a target that is not a FormNode throws.
                Return CType(m_navigator.Current, Evdavik.Nodes.FormNode)
            End Get
        End Property

        Public ReadOnly Property DocumentHandler As Evdavik.BasicApp.DocumentHandler
            Get
                Return m_documenthandler
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Progress hook called by Init with fractions from 0.1 to 0.7 and a step name; empty by
        ''' default.
        ''' </summary>
        Overridable Sub StartupStep(percent As Double, name As String)
        End Sub

        ''' <summary>
        ''' Both parts are optional: a setup without Modules or Switches skips that part. Modules
        ''' are loaded before the switches are applied.
        ''' </summary>
        Public Sub LoadAppSetup(setup As AppSetup)
            If setup.Modules IsNot Nothing Then
                Dim loader As New Evdavik.GlobalRes.ModuleLoader
                Dim modules As New List(Of String)
                ' The loader receives the setup's assembly names followed by the names of every
                ' assembly already loaded in the AppDomain, and resolves them against the
                ' executable's directory.
                For Each m In setup.Modules
                    modules.Add(m.assemblyname)
                Next
                For Each a As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
                    modules.Add(a.GetName().Name)
                Next
                loader.Load(modules.ToArray(), IO.Path.GetDirectoryName(Application.ExecutablePath))
                loader.SetLoader()
            End If
            If setup.Switches IsNot Nothing Then
                For Each sw In setup.Switches
                    sw.Apply()
                Next
            End If
        End Sub


        ''' <summary>
        ''' Steps run in a fixed order; an exception at any step skips all later steps. An
        ''' SException only sets abort, while any other exception is reported and leaves abort
        ''' unchanged. Documents.Template is configured by InitDocument and checked by
        ''' CheckFinalConfig last.
        ''' </summary>
        Overridable Sub Init()
            Try
                Evdavik.ErrorHandler.Stacktrace = True
                Evdavik.GlobalRes.Localized.Strings.NoMissingKeyException = True

                IniReg()
                startup()
                InitColors()

                StartupStep(0.1, "Catalog")
                InitKatalog()

                StartupStep(0.15, "Language Options")
                InitCulture()

                startsplash()

                StartupStep(0.2, "Manager")
                InitManager()

                StartupStep(0.3, "Document")
                InitDocument(Documents.Template)

                StartupStep(0.4, "Option Pages")
                InitOptionsPages()

                StartupStep(0.6, "Modules")
                InitModules()

                StartupStep(0.7, "Versions")
                InitVersion()

                Documents.Template.CheckFinalConfig()
            Catch ex As Evdavik.BasicApp.SException
                ' Init does not act on abort itself; the flag is left for callers to read.
                abort = True
            Catch pex As Exception
                Evdavik.ErrorHandler.ReportError(pex)
            End Try
        End Sub

        Overridable Sub startup()
        End Sub

        Overridable Sub InitManager()
        End Sub

        Overridable Sub startsplash()
        End Sub

        Overridable Sub InitVersion()

        End Sub

        Overridable Sub InitModules()
        End Sub

        Overridable Sub InitCulture()

        End Sub

        ''' <summary>
        ''' Sets shared defaults for control gradients, tables, charts and buttons; subclasses can
        ''' override to restyle.
        ''' </summary>
        Overridable Sub InitColors()
            Evdavik.BaseCtrl.BaseControl.FromColor = Color.AliceBlue
            Evdavik.BaseCtrl.BaseControl.ToColor = Color.LightSkyBlue
            Evdavik.Elements.Table.TableView.DefaultEmptyBackground = Brushes.LemonChiffon
            Evdavik.Elements.Table.TableStyles.Regular.fontsize = 8.25F
            Evdavik.Elements.Table.TableStyles.Regular.bold = False
            Evdavik.Elements.Table.TableStyles.Regular.TopPadding = 2
            Evdavik.Elements.Table.TableStyles.Regular.BottomPadding = 2
            Evdavik.Elements.Table.TableStyles.Title.fontsize = 10
            Evdavik.Elements.Table.TableStyles.Regular.align = ContentAlignment.MiddleRight
            Evdavik.Render.ChartRenderInfo.FromColor = Color.Beige
            Evdavik.Render.ChartRenderInfo.ToColor = Color.LemonChiffon
            Evdavik.Render.ChartRenderInfo.FrameColor = Color.Khaki
            Evdavik.BaseCtrl.BaseColors.ButtonBackgroundColor = Color.Lavender
            Evdavik.BaseCtrl.BaseColors.ButtonForegroundColor = Color.DarkBlue
        End Sub

        ''' <summary>
        ''' A normal return from Application.Run ends the loop; an exception closes the splash, is
        ''' reported and restarts the loop. The first three exceptions restart silently. From the
        ''' fourth on (errorcount = 4, 5, ...), each one shows the MultipleErrors question and only
        ''' a Yes keeps the loop going.
        ''' </summary>
        Overridable Sub Run(mainwindow As Form)

            Dim finished As Boolean = False
            While Not finished
                Try
                    Application.Run(mainwindow)
                    finished = True
                Catch pex As Exception
                    EndSplash()
                    Evdavik.ErrorHandler.ReportError(pex)
                    errorcount += 1
                    If errorcount > 3 Then
                        finished = (Evdavik.Message.Str("MultipleErrors", MessageBoxButtons.YesNo, MessageBoxIcon.Error) <> DialogResult.Yes)
                    End If
                End Try
            End While
        End Sub

        ''' <summary>
        ''' Set by Init when an SException stops startup.
        ''' </summary>
        Public abort As Boolean = False

        Overridable Sub IniReg()
        End Sub

        Overridable Sub InitKatalog()
        End Sub

        Overridable Sub InitDocument(doc As DocTemplate)

        End Sub

        Overridable Sub HideSplash() Implements Evdavik.BasicApp.IMainWindow.HideSplash
            EndSplash()
        End Sub

        ''' <summary>
        ''' Closes the splash once the main window has loaded and brings the window to the front.
        ''' </summary>
        Sub OnMainWindowLoad(sender As Object, e As EventArgs)
            EndSplash()
            m_mainwindow.Activate()
        End Sub

        Overridable Sub EndSplash()
            If Not IsNothing(splash) Then
                splash.Hide()
                splash.Dispose()
                splash = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Nesting depth of BeginWaitCursor calls: the cursor changes only on the 0 to 1 and 1 to 0
        ''' steps. Example: Begin, Begin, End keeps the wait cursor; the second End restores it.
        ''' </summary>
        Private m_wait As Integer
        Sub BeginWaitCursor() Implements Evdavik.BasicApp.IMainWindow.BeginWaitCursor
            m_wait += 1
            If m_wait = 1 Then
                MainWindow.Cursor = Cursors.WaitCursor
            End If
        End Sub


        Sub EndWaitCursor() Implements Evdavik.BasicApp.IMainWindow.EndWaitCursor
            ' An EndWaitCursor without a matching Begin is ignored, so the counter never goes
            ' below zero.
            If m_wait > 0 Then
                m_wait -= 1
                If m_wait = 0 Then
                    MainWindow.Cursor = Cursors.Default
                End If
            End If
        End Sub

        ''' <summary>
        ''' Prefers the file for the current UI language and falls back to the requested path even
        ''' when that file does not exist either.
        ''' </summary>
        Protected Overridable Function NativeFile(requestedfile As String) As IO.FileInfo
            Dim file As IO.FileInfo = OtherCultureFile(requestedfile, Threading.Thread.CurrentThread.CurrentUICulture)
            If file.Exists Then
                Return file
            Else
                Return New IO.FileInfo(requestedfile)
            End If
        End Function

        Protected Overridable Function OtherCultureFile(requestedfile As String, culture As Globalization.CultureInfo) As IO.FileInfo
            ' Inserts the lower-case two-letter language code before the extension, e.g.
            ' "C:\app\help.chm" with a German UI culture gives "C:\app\help.de.chm".
            Return New IO.FileInfo(IO.Path.Combine(IO.Path.GetDirectoryName(requestedfile), IO.Path.GetFileNameWithoutExtension(requestedfile) + "." + culture.TwoLetterISOLanguageName.ToLower() + IO.Path.GetExtension(requestedfile)))
        End Function

        Protected m_helpfile As String
        ''' <summary>
        ''' Nothing means not resolved yet; after the first read the value is a full path or "" when
        ''' the config has no entry or no file exists. "" is cached too, so the lookup is never
        ''' repeated.
        ''' </summary>
        Overridable ReadOnly Property helpfile As String
            Get
                If m_helpfile Is Nothing Then
                    m_helpfile = Evdavik.configfile.filename("helpfile")
                    If m_helpfile Is Nothing Then
                        m_helpfile = ""
                    Else
                        Dim file As IO.FileInfo = NativeFile(m_helpfile)
                        If Not file.Exists Then
                            m_helpfile = ""
                        Else
                            m_helpfile = file.FullName
                        End If
                    End If
                End If
                Return m_helpfile
            End Get
        End Property

        ''' <summary>
        ''' Handles Application.ApplicationExit: the document handler gets its exit call before the
        ''' settings are saved. Exceptions are reported instead of thrown because the application is
        ''' already shutting down.
        ''' </summary>
        Overridable Sub OnExit(sender As Object, e As EventArgs)
            Try
                If Instance IsNot Nothing Then
                    If Instance.DocumentHandler IsNot Nothing Then
                        Instance.DocumentHandler.OnExit()
                    End If
                    If Evdavik.GlobalRes.My.Settings IsNot Nothing Then
                        Evdavik.GlobalRes.My.Settings.Save()
                    End If
                End If
            Catch ex As Exception
                Evdavik.ErrorHandler.ReportError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Stored in the shared BaseMainWindow.AppName, so all readers see the same name.
        ''' </summary>
        Public Property Appname As String Implements Evdavik.BasicApp.IMainWindow.AppName
            Get
                Return Evdavik.BasicApp.BaseMainWindow.AppName
            End Get
            Set(value As String)
                Evdavik.BasicApp.BaseMainWindow.AppName = value
            End Set
        End Property

        Sub CmdRequestExit()
            RequestExit()
        End Sub

        ''' <summary>
        ''' Returns False when the user keeps the document. With no DocumentHandler, no save or
        ''' discard check is made. Window settings are saved before Application.Exit, which closes
        ''' the forms with ApplicationExitCall so that OnClosing does not ask again.
        ''' </summary>
        Overridable Function RequestExit() As Boolean
            If DocumentHandler IsNot Nothing Then
                If DocumentHandler.SaveOnExit Then
                    DocumentHandler.CmdFileSave()
                Else
                    If Not DocumentHandler.CanDiscard() Then
                        Return False
                    End If
                End If
            End If
            CType(MainWindow, PagedFrameC.PagedFrameWindow).SaveSettings()
            Application.Exit()
            Return False
        End Function

        ''' <summary>
        ''' With an empty or Nothing command the item is a plain menu item bound to no command;
        ''' bound or not, every item is added to ExtraMenuItems.
        ''' </summary>
        Protected Function CreateMenuItem(command As String, label As String) As ToolStripMenuItem
            If ExtraMenuItems Is Nothing Then
                ExtraMenuItems = New List(Of ToolStripMenuItem)
            End If
            Dim item As ToolStripMenuItem = New ToolStripMenuItem(label)

            If Not String.IsNullOrEmpty(command) Then
                ' The command name serves as both Tag and Name of the item.
                item.Tag = command
                item.Name = command
                Commands(command).AddItem(item)
            End If

            ExtraMenuItems.Add(item)
            Return item
        End Function


#Region "Menu Commands"
        ''' <summary>
        ''' Reports the exception a command handler threw and marks it handled for the command
        ''' agent.
        ''' </summary>
        Protected Sub OnCommandException(args As Evdavik.Commands.CommandAgent.CommandExceptionArgs)
            Evdavik.ErrorHandler.ReportError(args.ex)
            args.handled = True
        End Sub

        Sub CmdRefresh()
            CurrentNode.Refresh()
        End Sub

        Overridable Sub CmdHelpAbout()
            ' The about form receives a centred label of 418 by 326 pixels carrying the
            ' application name; Using disposes the form after the modal dialog closes.
            Using f As New Evdavik.BasicApp.FormAbout(New Label With {.Text = Appname, .Size = New Size(418, 326), .TextAlign = ContentAlignment.MiddleCenter})
                f.ShowDialog(MainWindow)
            End Using
        End Sub

        ''' <summary>
        ''' The outer Finally pairs EndWaitCursor with BeginWaitCursor on every path, while the
        ''' inner Catch reports failures of GetCopyDataObject or the clipboard. Nothing is copied
        ''' when there is no current node or it returns no data.
        ''' </summary>
        Protected Sub CmdEditCopy()
            Try
                Try
                    BeginWaitCursor()
                    If CurrentNode IsNot Nothing Then
                        Dim copydata As DataObject = CurrentNode.GetCopyDataObject
                        If copydata IsNot Nothing Then
                            Clipboard.SetDataObject(copydata)
                        End If
                    End If
                Catch ex As Exception
                    Evdavik.ErrorHandler.ReportError(ex)
                End Try
            Finally
                EndWaitCursor()
            End Try
        End Sub
#End Region

        Protected Overridable Sub InitOptionsPages()
        End Sub

        Overridable Sub prepareprintdocument(pd As Evdavik.Render.HeadedPrintDocument)
        End Sub

#Region "Main Window"
        ''' <summary>
        ''' Called from the MW setter. It subscribes to the shared rename and selection events and
        ''' to the document tracker events, then builds the details panel around the heading from
        ''' CreateHeading.
        ''' </summary>
        Sub StartWindow()
            AddHandler Evdavik.Nodes.FormNode.Renamed, AddressOf OnNodeRenamed
            AddHandler Evdavik.Render.RenderedForm.SelectionChanged, AddressOf OnSelectionChanged
            AddHandler CurrentDocumentInformation.DocumentInfoChanged, AddressOf UpdateWindowCaption
            AddHandler CurrentDocumentInformation.DocumentChanged, AddressOf OnCurrentDocumentChanged
            details = New DetailPanel1(CreateHeading)
        End Sub

        Public Property Navigator As HistNav.NavigatorStack
            Get
                Return m_navigator
            End Get
            Set(value As HistNav.NavigatorStack)
                ' Handlers are attached only to a non-Nothing stack.
                m_navigator = value
                If value IsNot Nothing Then
                    AddHandler value.Modified, AddressOf OnStackModified
                    AddHandler value.BeforeModified, AddressOf OnBeforeStackModified
                End If

            End Set
        End Property

        ''' <summary>
        ''' Passed to SetDetails; the default keeps the navigation on the left.
        ''' </summary>
        Public Overridable ReadOnly Property navigationright As Boolean
            Get
                Return False
            End Get
        End Property

#Region "Titelzeile"
        ''' <summary>
        ''' Example: with DefaultExtension ".abc", "Report.abc" gives "App - Report", while
        ''' "Report.csv" keeps its extension: "App - Report.csv". Without file info only the
        ''' application name is shown. Subclasses can append to the caption in
        ''' UpdateWindowCaptionExtension.
        ''' </summary>
        Protected Overridable Sub UpdateWindowCaption(sender As Evdavik.BaseData.IDocumentInformation)
            If CurrentDocumentInformation.CurrentFileInfo Is Nothing Then
                MainWindow.Text = Instance.Appname
            Else
                Dim fname As String = CurrentDocumentInformation.CurrentFileInfo.Name
                If CurrentDocumentInformation.CurrentFileInfo.Extension = Instance.DocumentHandler.DefaultExtension Then
                    fname = IO.Path.GetFileNameWithoutExtension(fname)
                End If
                MainWindow.Text = String.Format("{0} - {1}", Instance.Appname, fname)
            End If
            UpdateWindowCaptionExtension()
        End Sub

        Protected Overridable Sub UpdateWindowCaptionExtension()
        End Sub
#End Region

#Region "Dokument-Zeugs"
        ''' <summary>
        ''' Same steps as CmdEditCopy, but reached through Instance.
        ''' </summary>
        Protected Sub CmdBearbeitenKopieren()
            Try
                Try
                    Instance.BeginWaitCursor()
                    If Instance.CurrentNode IsNot Nothing Then
                        Dim copydata As DataObject = Instance.CurrentNode.GetCopyDataObject
                        If copydata IsNot Nothing Then
                            Clipboard.SetDataObject(copydata)
                        End If
                    End If
                Catch ex As Exception
                    Evdavik.ErrorHandler.ReportError(ex)
                End Try
            Finally
                Instance.EndWaitCursor()
            End Try
        End Sub

        ''' <summary>
        ''' Creates the heading once and returns the same control afterwards; OnStackModified and
        ''' UpdateHeading use the field, so StartWindow must have run before navigation starts.
        ''' </summary>
        Protected Function CreateHeading() As Control
            If heading Is Nothing Then
                heading = New NavBase.forms.Heading
                heading.BackgroundImage = Evdavik.BaseCtrl.BaseControl.DefaultBackgroundImage
            End If
            Return heading
        End Function


#End Region
#End Region

#Region "OptionPages"
        ''' <summary>
        ''' Adds two tabs to the options dialog: file handling with the recent-file list, and print
        ''' header and footer bound to the "Printing" setting. The print page casts form to
        ''' FormOptions, so another IFormOptions type throws.
        ''' </summary>
        Public Overridable Sub OnAddOptions(tc As TabControl, form As Evdavik.BaseData.IFormOptions)
            Dim filepage As New Evdavik.BasicApp.FileOpenPage(form, False)
            filepage.FHO = Instance.DocumentHandler.FileHandling
            filepage.RFL = Instance.DocumentHandler.recentfiles
            tc.TabPages.Add(New Evdavik.BasicApp.TabbedControl(filepage))
            Dim printpage As New Evdavik.BasicApp.PrintHeaderPage(CType(form, Evdavik.BasicApp.FormOptions))
            printpage.po = CType(Evdavik.GlobalRes.My.Settings.Item("Printing"), Evdavik.Render.HeaderFooter)
            tc.TabPages.Add(New Evdavik.BasicApp.TabbedControl(printpage))
        End Sub
#End Region

#Region "Commands"
        ''' <summary>
        ''' Copy follows the node's Copyable flag, and Excel export is enabled when a table is
        ''' selected or the node contains tables. A Nothing node leaves both states as they are.
        ''' </summary>
        Overridable Sub UpdateCommands(newnode As Evdavik.Nodes.FormNode)
            If newnode IsNot Nothing Then
                Instance.Commands("EditCopy").Enabled = newnode.Copyable
                Instance.Commands("ExcelExport").Enabled = (newnode.IsTableSelected OrElse newnode.ContainsTables)
            End If
        End Sub
#End Region


#Region "Navigation"
        Public Sub DoBuildTree()
            ' The history is cleared before the rebuild so it holds no nodes from the previous
            ' tree.
            Navigator.Clear()

            Try
                ' Build errors are reported and leave the navigator empty.
                Treebuilder.BuildTree(TreeView, NodeResolver, CurrentDocument)
            Catch ex As Exception
                Evdavik.ErrorHandler.ReportError(ex)
            Finally
            End Try
        End Sub

        Protected Sub OnNodeRenamed(ByVal sender As Evdavik.Nodes.FormNode)
            ' Only a rename of the node on screen changes the heading.
            If sender Is Instance.CurrentNode Then
                UpdateHeading()
            End If
        End Sub

        Protected Sub OnSelectionChanged(ByVal sender As Evdavik.Render.RenderedForm)
            ' A new selection can change whether a table is selected, so command states are
            ' recomputed for the current node.
            UpdateCommands(Instance.CurrentNode)
        End Sub

        Protected Sub OnCurrentDocumentChanged(ByVal sender As Evdavik.BasicApp.CurrentDocument)
            DoBuildTree()
        End Sub

        ''' <summary>
        ''' Starting at the node being left, OnLeave is called on it and its parents until a node is
        ''' reached for which the new node's HasParent returns True, or the root is passed. Example:
        ''' if HasParent is True for A but not for B, leaving B (child of A) calls only B.OnLeave. A
        ''' Nothing new node makes HasParent throw, and that is reported.
        ''' </summary>
        Protected Sub OnBeforeStackModified(ByVal sender As HistNav.NavigatorStack, ByVal newnode As HistNav.INavigateTarget)
            Dim prev As Evdavik.Nodes.FormNode = CType(sender.Current, Evdavik.Nodes.FormNode)
            Dim nn As Evdavik.Nodes.FormNode = CType(newnode, Evdavik.Nodes.FormNode)
            Try
                If prev IsNot Nothing Then
                    While prev IsNot Nothing AndAlso Not nn.HasParent(prev)
                        prev.OnLeave()
                        prev = CType(prev.Parent, Evdavik.Nodes.FormNode)
                    End While
                End If
            Catch ex As Exception
                Evdavik.ErrorHandler.ReportError(ex)
            End Try
        End Sub


        ''' <summary>
        ''' details.current is set even when the target is Nothing; heading, commands, title and
        ''' home image are updated only for a FormNode, and ToForm runs last. On error the splash is
        ''' closed before the report, and the Finally always ends the wait cursor.
        ''' </summary>
        Protected Sub OnStackModified(ByVal sender As HistNav.NavigatorStack, ByVal newnode As HistNav.INavigateTarget)
            Try
                Try
                    Instance.BeginWaitCursor()
                    details.current = CType(newnode, Evdavik.Nodes.FormNode)
                    Dim fn As Evdavik.Nodes.FormNode = CType(newnode, Evdavik.Nodes.FormNode)
                    If fn IsNot Nothing Then
                        heading.Updateheading(fn, CurrentDocument)
                        UpdateCommands(fn)
                        heading.apptitle = fn.AppTitle
                        heading.HomeImage = fn.HomeImage

                    End If
                    If fn IsNot Nothing Then
                        fn.ToForm()
                    End If
                Catch ex As Exception
                    Instance.HideSplash()
                    Evdavik.ErrorHandler.ReportError(ex)
                End Try
            Finally
                Instance.EndWaitCursor()
            End Try
        End Sub

        ''' <summary>
        ''' Refreshes the heading from the current node and document; needs heading to exist.
        ''' </summary>
        Public Sub UpdateHeading()
            heading.Updateheading(Instance.CurrentNode, CurrentDocument)
        End Sub

#End Region
    End Class
End Namespace
