' Builds and shows the options dialog from page definitions registered by name. Names match
' regardless of case. Callers pass the names of the pages they want, and each matching definition
' creates its page inside a new FormOptions dialog. Modules can add more tabs by handling
' AddOptions. When the dialog closes, OptionsOK is raised for an OK result and OptionsCancel for
' any other result. Help clicks on the dialog are passed on through OptionsHelp. Callers reach one
' shared manager through Instance.
Imports Evdavik.BaseData
Imports System.Collections.Generic
Imports Evdavik.GlobalRes
Imports Evdavik.Basics

Public Class OptionsPageManager
    ''' <summary>
    ''' Keys are compared ignoring culture and case, so "toolpage" finds the definition registered
    ''' as "ToolPage".
    ''' </summary>
    Private m_pages As New Dictionary(Of String, OptionsPageDefinition)(StringComparer.InvariantCultureIgnoreCase)
    Public Sub AddPage(ByVal opd As OptionsPageDefinition)
        ' Dictionary.Add throws if a page with the same name, ignoring case, is already
        ' registered.
        m_pages.Add(opd.name, opd)
    End Sub

    ''' <summary>
    ''' Event zum Hinzufügen weiterer OptionsSeiten
    ''' durch die jeweiligen Module.
    ''' </summary>
    ''' <param name="tc"></param>
    ''' <param name="form"></param>
    Public Event AddOptions(ByVal tc As TabControl, ByVal form As IFormOptions)

    Public Event OptionsOK()
    Public Event OptionsCancel()
    Public Event OptionsHelp(ByVal t As TabPage)

    ''' <summary>
    ''' An unknown name shows a message, and a page that fails to build is reported; in both cases
    ''' the remaining names are still processed. AddOptions runs after the named pages, so module
    ''' tabs follow them.
    ''' </summary>
    Public Sub CmdOptions(ByVal doc As IDocument, Optional ByVal pages As IEnumerable(Of String) = Nothing)
        Dim fo As New FormOptions
        Dim opd As OptionsPageDefinition
        If Not pages Is Nothing Then
            'Übergebene Optionsseiten auswerten
            opd = Nothing
            For Each sName As String In pages
                If m_pages.TryGetValue(sName, opd) Then
                    Try
                        fo.AddPage(opd.CreatePage(fo, doc))
                    Catch ex As Exception
                        ErrorHandler.ReportError(New InvalidOperationException( _
                            String.Format("OptionsPage {0} konnte nicht erstellt werden ", sName), ex))
                    End Try
                Else
                    Message.Box(String.Format("OptionsPage {0} nicht gefunden", sName))
                End If
            Next
        End If

        RaiseEvent AddOptions(fo.TabControl1, fo)

        AddHandler fo.HelpClicked, AddressOf OnOptionsHelp
        If fo.ShowDialog = DialogResult.OK Then
            RaiseEvent OptionsOK()
        Else
            RaiseEvent OptionsCancel()
        End If
        ' Disposed only after OptionsOK or OptionsCancel has been raised.
        fo.Dispose()

    End Sub

    ''' <summary>
    ''' Differs from CmdOptions in three ways: unknown names are skipped silently, CreatePage
    ''' exceptions propagate to the caller, and AddOptions is not raised, so only the requested
    ''' pages appear.
    ''' </summary>
    Public Sub CmdOptionsSelectedPages(ByVal doc As IDocument, ByVal pages As IEnumerable(Of String))

        Dim fo As New FormOptions
        Dim opd As OptionsPageDefinition

        If Not pages Is Nothing Then
            'Übergebene Optionsseiten auswerten
            opd = Nothing
            For Each sName As String In pages
                If m_pages.TryGetValue(sName, opd) Then
                    fo.AddPage(opd.CreatePage(fo, doc))
                End If
            Next
        End If


        AddHandler fo.HelpClicked, AddressOf OnOptionsHelp


        If fo.ShowDialog = DialogResult.OK Then
            RaiseEvent OptionsOK()
        Else
            RaiseEvent OptionsCancel()
        End If
        fo.Dispose()

    End Sub



    Protected Sub OnOptionsHelp(ByVal t As TabPage)
        RaiseEvent OptionsHelp(t)
    End Sub

    Protected Shared CurrentInstance As New OptionsPageManager

    Public Shared ReadOnly Property Instance() As OptionsPageManager
        Get
            Return CurrentInstance
        End Get
    End Property

    ''' <summary>
    ''' Lets a form built elsewhere collect the same module pages by raising AddOptions for its tab
    ''' control.
    ''' </summary>
    Public Sub OnAddOptions(ByVal tc As TabControl, ByVal form As IFormOptions)
        RaiseEvent AddOptions(tc, form)
    End Sub
End Class
