' Tracks the one current document: its file, file type, read-only and unsaved flags, and the
' document object, exposed through BaseData.IDocumentInformation. The constructor stores the first
' instance in the shared Instance, and a second construction throws, so Instance is Nothing until
' one has been created. IsUnsaved and CurrentFileInfo raise DocumentInfoChanged only when their
' value actually changes, and Document raises DocumentChanged only for a different object
' reference. Setting IsReadonly or CurrentFileType raises nothing, so listeners hear of those
' changes only if OnDocumentInfoChanged is called.
Imports System.IO

Public Class CurrentDocument
    Implements BaseData.IDocumentInformation

    Private m_CurrentFileType As FileType
    Private m_CurrentFileInfo As FileInfo

    'For Interfacing IDocInfo
    Private m_currentDocument As BaseData.IDocumentInformation
    Private m_readonly As Boolean
    Private m_modified As Boolean
    Public Event DocumentInfoChanged(ByVal obj As BaseData.IDocumentInformation) Implements BaseData.IDocumentInformation.DocumentInfoChanged

    Private Shared m_Instance As CurrentDocument

    Private m_doc As Object

    Public Shared ReadOnly Property Instance() As CurrentDocument
        Get
            Return m_Instance
        End Get
    End Property

    Public Sub New()
        ' m_Instance is never cleared, so any second construction throws, even if the first object
        ' is no longer in use.
        If (Not m_Instance Is Nothing) Then Throw New InvalidOperationException("Only one current document handler allowed")
        m_Instance = Me
    End Sub

    Public ReadOnly Property FileInfo() As FileInfo Implements BaseData.IDocumentInformation.FileInfo
        Get
            Return m_CurrentFileInfo
        End Get
    End Property
    Public ReadOnly Property FileType() As BaseData.IFileType Implements BaseData.IDocumentInformation.FileType

        Get
            Return m_CurrentFileType
        End Get
    End Property

    ''' <summary>
    ''' The interface members are implemented privately and return the same fields as the public
    ''' IsReadonly and IsUnsaved.
    ''' </summary>
    Private ReadOnly Property DocumentInformation_IsReadonly() As Boolean Implements BaseData.IDocumentInformation.IsReadonly
        Get
            Return m_readonly
        End Get
    End Property

    Private ReadOnly Property DocumentInformation_IsUnsaved() As Boolean Implements BaseData.IDocumentInformation.IsUnsaved
        Get
            Return m_modified
        End Get
    End Property

    Public Property IsUnsaved() As Boolean
        Get
            Return m_modified
        End Get
        Set(ByVal value As Boolean)
            If (value <> m_modified) Then
                m_modified = value
                OnDocumentInfoChanged()
            End If
        End Set
    End Property

    Public Property IsReadonly() As Boolean
        Get
            Return m_readonly
        End Get
        Set(ByVal value As Boolean)
            m_readonly = value
        End Set
    End Property

    Public Property CurrentFileType() As FileType
        Get
            Return m_CurrentFileType
        End Get
        Set(ByVal value As FileType)
            m_CurrentFileType = value
        End Set
    End Property

    Public Property CurrentFileInfo() As FileInfo
        Get
            Return m_CurrentFileInfo
        End Get
        Set(ByVal value As FileInfo)
            ' Going from a file to Nothing raises the event, but Nothing to Nothing stays silent.
            If (value Is Nothing) Then
                If (Not m_CurrentFileInfo Is Nothing) Then
                    m_CurrentFileInfo = value
                    OnDocumentInfoChanged()
                End If
            Else
                ' FileInfo does not override Equals, so this is a reference check: a new FileInfo
                ' for the same path still counts as a change and raises the event.
                If (Not value.Equals(m_CurrentFileInfo)) Then
                    m_CurrentFileInfo = value
                    OnDocumentInfoChanged()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Public so callers can announce changes made through setters that raise nothing themselves,
    ''' such as IsReadonly.
    ''' </summary>
    Public Sub OnDocumentInfoChanged()
        RaiseEvent DocumentInfoChanged(Me)
    End Sub

    Public Overridable Property Document() As Object
        Get
            Return Me.m_doc
        End Get
        Set(ByVal Value As Object)
            ' Compares by reference, so assigning the same object again is silent, while a
            ' distinct but equal object raises DocumentChanged.
            If (Not Object.ReferenceEquals(m_doc, Value)) Then
                Me.m_doc = Value
                RaiseEvent DocumentChanged(Me)
            End If
        End Set
    End Property

    Public Event DocumentChanged(ByVal sender As CurrentDocument)

End Class
