' Keeps a most-recently-used file list, newest first and capped at maxfiles, and mirrors it into a
' menu after a fixed anchor item. The menu is either a classic MenuItem or a ToolStripMenuItem,
' bound through one of the initmenu overloads. AddFile, a shrinking maxfiles and the binding calls
' all rebuild the menu through the parameterless initmenu. Each rebuild also drops entries whose
' file no longer exists. Clicking an entry raises FileClick with the path recovered from the item
' caption.
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms

Public Class RecentFileList
    Private m_files As New List(Of String)
    Private m_maxMRU As Integer = 4

    Public Const DefaultSettingsName As String = "MRU"
    ''' <summary>
    ''' Used to load and save the list; the setter skips empty strings and does not apply maxfiles,
    ''' so the cap takes effect at the next AddFile.
    ''' </summary>
    Public Property MRU() As String()
        Get
            Return m_files.ToArray
        End Get
        Set(ByVal Value As String())
            m_files.Clear()
            For Each s As String In Value
                If s <> "" Then m_files.Add(s)
            Next
        End Set
    End Property
    Public Property maxfiles() As Integer
        Get
            Return m_maxMRU
        End Get
        Set(ByVal Value As Integer)
            ' Values above 10 are ignored, so setting 12 keeps the old limit; the menu is rebuilt
            ' only when entries had to be cut off.
            If Value > 10 Then Return
            If m_maxMRU = Value Then Return

            m_maxMRU = Value

            If m_files.Count > Value Then
                m_files.RemoveRange(Value, m_files.Count - Value)
                initmenu()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An existing path moves to the front instead of being duplicated. Example with limit 4 and
    ''' list [a,b,c,d]: adding c gives [c,a,b,d], then adding e gives [e,c,a,b].
    ''' </summary>
    Public Sub AddFile(ByVal file As String)
        m_files.Remove(file)
        m_files.Insert(0, file)
        If m_files.Count > maxfiles Then
            m_files.RemoveRange(maxfiles, m_files.Count - maxfiles)
        End If
        initmenu()
    End Sub

    Public Event FileClick(ByVal filename As String)

    Private m_menu As MenuItem
    Private m_lastitem As MenuItem, m_toollastitem As ToolStripMenuItem
    Public Sub initmenu(ByVal menu As MenuItem, ByVal lastitem As MenuItem)
        m_menu = menu
        m_lastitem = lastitem
        initmenu()
    End Sub
    Private m_toolMenu As ToolStripMenuItem
    Public Sub initmenu(ByVal menu As ToolStripMenuItem, ByVal lastitem As ToolStripMenuItem)
        m_toolMenu = menu
        m_toollastitem = lastitem
        initmenu()
    End Sub

    Protected Sub initmenu()
        ' If both menu kinds are bound, the classic menu wins.
        If m_menu Is Nothing Then inittoolmenu() Else initoldmenu()
    End Sub

    Protected Sub initoldmenu()
        If m_menu Is Nothing Or m_lastitem Is Nothing Then Return
        ' Every item after the anchor is removed, so the anchor must be the last fixed entry; an
        ' anchor missing from the menu throws.
        Dim i As Integer = m_menu.MenuItems.IndexOf(m_lastitem)
        If i < 0 Then Throw New InvalidOperationException("Invalid last menuitem specified")
        i = i + 1
        While m_menu.MenuItems.Count > i
            m_menu.MenuItems.RemoveAt(i)
        End While

        Dim file As String
        ' Missing paths are collected first and removed afterwards, because removing from m_files
        ' inside its own For Each would throw.
        Dim delfiles As List(Of String)
        If m_files.Count > 0 Then
            delfiles = New List(Of String)
            For Each file In m_files
                Dim fi As New FileInfo(file)
                If Not fi.Exists Then
                    delfiles.Add(file)
                End If
            Next
            For Each file In delfiles
                m_files.Remove(file)
            Next
        End If

        If m_files.Count > 0 Then
            m_menu.MenuItems.Add(New MenuItem("-"))
            Dim mi As MenuItem
            For i = 0 To m_files.Count - 1
                ' The caption is "&n path", with the ampersand making n a keyboard accelerator;
                ' MRU_Click relies on this prefix.
                mi = New MenuItem(String.Format("&{0} {1}", i + 1, m_files(i)))
                m_menu.MenuItems.Add(mi)
                AddHandler mi.Click, AddressOf MRU_Click
            Next
        End If
    End Sub
    Protected Sub inittoolmenu()
        If m_toolMenu Is Nothing Or m_toollastitem Is Nothing Then Return
        Dim i As Integer = m_toolMenu.DropDownItems.IndexOf(m_toollastitem)
        If i < 0 Then Throw New InvalidOperationException("Invalid last menuitem specified")
        i = i + 1
        While m_toolMenu.DropDownItems.Count > i
            m_toolMenu.DropDownItems.RemoveAt(i)
        End While

        Dim file As String
        Dim delfiles As List(Of String)
        If m_files.Count > 0 Then
            delfiles = New List(Of String)
            For Each file In m_files
                Dim fi As New FileInfo(file)
                If Not fi.Exists Then
                    delfiles.Add(file)
                End If
            Next
            For Each file In delfiles
                m_files.Remove(file)
            Next
        End If

        If m_files.Count > 0 Then
            m_toolMenu.DropDownItems.Add(New ToolStripSeparator)
            Dim mi As ToolStripMenuItem
            For i = 0 To m_files.Count - 1
                mi = New ToolStripMenuItem(String.Format("&{0} {1}", i + 1, m_files(i)))
                m_toolMenu.DropDownItems.Add(mi)
                AddHandler mi.Click, AddressOf MRU_Click
            Next
        End If
    End Sub

    Private Sub MRU_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf (sender) Is MenuItem Then
            ' Strips the three-character prefix and trims: "&1 C:\a.txt" gives "C:\a.txt", and
            ' "&10 C:\a.txt" leaves " C:\a.txt", which Trim cleans.
            RaiseEvent FileClick(DirectCast(sender, MenuItem).Text.Substring(3).Trim)
        Else
            RaiseEvent FileClick(DirectCast(sender, ToolStripMenuItem).Text.Substring(3).Trim)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the list is empty.
    ''' </summary>
    Public Function MostRecent() As String
        If m_files.Count = 0 Then Return Nothing
        Return m_files(0)
    End Function

End Class
