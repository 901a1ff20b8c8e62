' Options page that shows and edits the file-handling settings and the size of the recent-file
' list. The FHO and RFL setters copy the given objects' values into the controls. OnApply, hooked
' to the dialog's ApplyClicked event, writes the control values back into fh and rf, which callers
' read through FHO and RFL. Both objects must be assigned before Apply is raised.
Imports Evdavik.BaseData
Imports System.Windows.Forms
Imports Evdavik.GlobalRes

''' <summary>
   ''' Seite für die Anwenderspezifischen Optionen
''' </summary>
Public Partial Class FileOpenPage
       Inherits UserControl

       ''' <summary>
       ''' Filled through FHO and updated by OnApply.
       ''' </summary>
       Protected fh As FileHandlingOptions
       Protected rf As RecentFileList

#Region "Constructor"
       ''' <summary>
       ''' Konstruktor mit Optionsdialog und Bit, ob die gespeicherten Einstellungen geladen werden
       ''' </summary>
       Sub New(form As IFormOptions, LoadDefault As Boolean)
           ' This call is required by the Windows Form Designer.
           InitializeComponent()

           'Die Beschriftung der Controls auf der Seite
           AddHandler form.ApplyClicked, AddressOf OnApply
           Dim res As LocalizedStrings = Localized.Strings
           Text = res("FP.Caption")
           SaveOnExit.Text = res("FP.SaveOnExit")
           ReopenOnStartup.Text = res("FP.ReOpenOnStartup")
           AutoSave.Text = res("FP.AutoSave")
           lblAlle.Text = res("FP.AutoSave.Interval")
           lblMinutes.Text = res("FP.AutoSave.Minutes")
           lblRecentFiles.Text = res("FP.NumberOfRecentFiles")

           ' Stored settings are loaded only when LoadDefault is true; otherwise the caller must
           ' assign FHO and RFL itself.
           If LoadDefault Then
               ' Assigning through the properties rather than the fields also fills the controls.
               RFL = CType(Evdavik.GlobalRes.My.Settings.Item("MRU"), RecentFileList)
               FHO = CType(Evdavik.GlobalRes.My.Settings.Item("FileHandling"), FileHandlingOptions)
           End If
       End Sub

#End Region

	''' <summary>
       ''' Autosave ist aus, dann wird die Zeit disabled
	''' </summary>
	Private sub AutoSave_CheckedChanged(sender As Object, e As EventArgs) Handles AutoSave.CheckedChanged
           ' The interval controls are usable only while autosave is on; when it is off, OnApply
           ' stores 0 and ignores the interval.
           lblAlle.Enabled = AutoSave.Checked
           lblMinutes.Enabled = AutoSave.Checked
           AutoSaveTime.Enabled = AutoSave.Checked
       End Sub

	''' <summary>
       ''' Die interne Struktur wird für das Programm neu gesetzt.
	''' </summary>
	''' <param name="bOK"></param>
	Public Sub OnApply (bOK As Boolean)
           ' Zero encodes disabled autosave, and the FHO setter reads any value above zero as
           ' enabled; for example, 5 checks AutoSave with an interval of 5.
           If AutoSave.Checked Then
               fh.AutoSave = Convert.ToInt32(AutoSaveTime.Value)
           Else
               fh.AutoSave = 0
           End If
           rf.maxfiles = Convert.ToInt32(MaximumMRU.Value)

           fh.SaveOnExit = SaveOnExit.Checked
           fh.ReOpenOnStart = ReopenOnStartup.Checked

           fh.SaveComputedValues = SaveComputedValues.Checked
           fh.SaveSimResults = SaveSimResults.Checked
           fh.LockFile = LockFile.Checked
       End Sub

       Public Property FHO() As FileHandlingOptions
           Get
               Return fh
           End Get
           Set(Value As FileHandlingOptions)
               fh = Value

               AutoSaveTime.Value = fh.AutoSave
               SaveOnExit.Checked = fh.SaveOnExit
               ReopenOnStartup.Checked = fh.ReOpenOnStart

               ' These lines set the enabled state directly because CheckedChanged does not fire
               ' when Checked keeps its value.
               AutoSave.Checked = fh.AutoSave > 0
               lblAlle.Enabled = fh.AutoSave > 0
               lblMinutes.Enabled = fh.AutoSave > 0
               AutoSaveTime.Enabled = fh.AutoSave > 0

               SaveComputedValues.Checked = fh.SaveComputedValues
               SaveSimResults.Checked = fh.SaveSimResults
               LockFile.Checked = fh.LockFile
           End Set
       End Property

       Public Property RFL() As RecentFileList
           Get
               Return rf
           End Get
           Set(Value As RecentFileList)
               rf = Value
               ' Only maxfiles is shown; this page leaves the file entries untouched.
               MaximumMRU.Value = rf.maxfiles
           End Set
       End Property

       Private Sub SaveSimResults_CheckedChanged(sender As Object, e As EventArgs) Handles SaveSimResults.CheckedChanged
       End Sub

   End Class
