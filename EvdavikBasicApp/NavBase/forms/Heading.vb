' Shows an application header: the app name and page heading on a strip, an optional home image, a
' hint text and a breadcrumb path to the current FormNode. Colors and images are shared by all
' instances. Setting a shared property stores the value and raises a shared event that each
' Heading subscribed to in its constructor, and each Heading then reapplies the value to its own
' child controls. Updateheading fills the title, hint and path from a node and remembers that
' node, so that clicking a path entry asks it to go to the clicked node.
Imports Evdavik.BasicApp
Namespace Global.NavBase.forms

    Partial Public Class Heading
        Inherits System.Windows.Forms.UserControl

        Public Sub New()
            InitializeComponent()
            ' Applies the current shared images at creation; later changes arrive through the
            ' shared events handled below.
            HomeImage = m_HomeImage
            Strip.ImageStrip = ImageStrip

            ' These subscriptions tie this instance to every later change of the shared color and
            ' image properties.
            AddHandler BaseColorChanged, AddressOf OnBaseColorChanged
            AddHandler ImageStripChanged, AddressOf OnImageStripChanged
            AddHandler HomeImageChanged, AddressOf OnHomeImageChanged
            AddHandler PathControl1.PathClicked, AddressOf OnPathClicked
        End Sub

        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Property apptitle() As String
            Get
                Return Strip.AppName
            End Get
            Set(ByVal value As String)
                Strip.AppName = value
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Property HomeImage() As Image
            Get
                Return HomeBox.Image
            End Get
            Set(ByVal value As Image)
                ' A Nothing image falls back to the shared default image, and the box is hidden
                ' when that is also Nothing.
                If value Is Nothing Then
                    HomeBox.Image = DefaultHomeImage
                Else
                    HomeBox.Image = value
                End If
                HomeBox.Visible = HomeBox.Image IsNot Nothing
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Property heading() As String
            Get
                Return Strip.HeaderText
            End Get
            Set(ByVal value As String)
                Strip.HeaderText = value
            End Set
        End Property


        Public Event Home()

        Private Sub PictureBoxDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent Home()
        End Sub

        Private m_current As Evdavik.Nodes.FormNode
        ''' <summary>
        ''' The breadcrumb runs from the root down to the parent of current. Example: for C under B
        ''' under A, the path is A, B, and C's heading is shown as the title. A parent that is not a
        ''' FormNode makes DirectCast throw.
        ''' </summary>
        Public Sub Updateheading(ByVal current As Evdavik.Nodes.FormNode, ByVal doc As Evdavik.BaseData.IDocument)
            Dim items As New List(Of KeyValuePair(Of String, Evdavik.Nodes.NodeID))
            ' With no node, the title and hint are cleared and the path is set from an empty list.
            If current Is Nothing Then
                heading() = ""
                Me.hinweistext.Text = ""
            Else
                heading() = current.heading()
                hinweistext.Text = current.InfoText

                Dim node As Evdavik.Nodes.FormNode = current
                Do
                    ' DirectCast of a Nothing parent yields Nothing, which ends the loop after the
                    ' root.
                    node = DirectCast(node.Parent, Evdavik.Nodes.FormNode)
                    If Not (node Is Nothing) Then
                        ' Inserting at index 0 while climbing puts the root first in the list.
                        items.Insert(0, New KeyValuePair(Of String, Evdavik.Nodes.NodeID)(node.Text, node.NodeUniqueID))
                    End If
                Loop While Not (node Is Nothing)
            End If
            ' The hint label shows only when there is hint text.
            hinweistext.Visible = hinweistext.Text <> ""

            PathControl1.SetItems(items)


            ' Kept so that OnPathClicked can navigate from the node currently shown.
            Me.m_current = current
        End Sub

#Region "Farbeigenschaften"

        Shared Event BaseColorChanged()
        <Evdavik.GlobalRes.ExternalSwitchAttribute("Header Hintergrundfarbe")> _
        Public Shared Property BaseColor() As Color
            Get
                Return m_BaseColor
            End Get
            Set(ByVal Value As Color)
                m_BaseColor = Value
                ' Every subscribed Heading recolors at once through OnBaseColorChanged.
                RaiseEvent BaseColorChanged()
            End Set
        End Property
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            ' Colors are first applied at load rather than in the constructor, together with the
            ' light backgrounds taken from BaseColors.
            OnBaseColorChanged()
            hinweistext.BackColor = Evdavik.BaseCtrl.BaseColors.LightestBackground
            Me.BackColor = Evdavik.BaseCtrl.BaseColors.LighterBackground
        End Sub

        Protected Sub OnBaseColorChanged()
            Strip.AppNameForeground = m_BaseColor
            Strip.BackColor = m_BaseColor
            Strip.HeaderForeground = m_TextColor
            PathControl1.BackColor = m_BaseColor
            PathControl1.ForeColor = m_TextColor
            ' If text and base colors are equal, the path text would blend into its background, so
            ' it falls back to black. For example, setting both to White gives black path text,
            ' while the strip header keeps the equal color.
            If m_TextColor = m_BaseColor Then
                PathControl1.ForeColor = System.Drawing.Color.Black
            End If

        End Sub
        <Evdavik.GlobalRes.ExternalSwitchAttribute("Header Textfarbe")> _
        Public Shared Property HeaderTextColor() As Color
            Get
                Return m_TextColor
            End Get
            Set(ByVal Value As Color)
                m_TextColor = Value
                ' A text color change raises the same event as a base color change, since
                ' OnBaseColorChanged applies both colors.
                RaiseEvent BaseColorChanged()
            End Set
        End Property
        Private Shared m_TextColor As Color = Color.White
        ''' <summary>
        ''' Defaults used until BaseColor or HeaderTextColor are set.
        ''' </summary>
        Private Shared m_BaseColor As Color = Color.FromArgb(49, 44, 129)

#End Region

#Region "Bildeigenschaften"

        Shared Event ImageStripChanged()
        <Evdavik.GlobalRes.ExternalSwitchAttribute("Header Strip-Image")> _
        Public Shared Property ImageStrip() As Image
            Get
                Return m_ImageStrip
            End Get
            Set(ByVal Value As Image)
                m_ImageStrip = Value
                RaiseEvent ImageStripChanged()
            End Set
        End Property
        Protected Sub OnImageStripChanged()
            ' Only the strip changes; the image is not checked for Nothing here.
            Strip.ImageStrip = m_ImageStrip
        End Sub

        Protected Sub OnHomeImageChanged()
            HomeImage = m_HomeImage
        End Sub
        Shared Event HomeImageChanged()
        <Evdavik.GlobalRes.ExternalSwitchAttribute("Header Home-Image")> _
        Public Shared Property DefaultHomeImage() As Image
            Get
                Return m_HomeImage
            End Get
            Set(ByVal Value As Image)
                ' Each Heading reacts through OnHomeImageChanged, which passes the new default
                ' through the HomeImage setter, so visibility of the home box follows too.
                m_HomeImage = Value
                RaiseEvent HomeImageChanged()
            End Set
        End Property
        Private Shared m_HomeImage As Image
        Private Shared m_ImageStrip As Image

#End Region

        Protected Overrides Sub OnLayout(ByVal e As System.Windows.Forms.LayoutEventArgs)
            MyBase.OnLayout(e)
            ' Invalidating after every layout pass, for example on resize, makes the whole control
            ' repaint.
            Me.Invalidate()
        End Sub
        Protected Sub OnPathClicked(ByVal sender As Object, ByVal target As Evdavik.Nodes.NodeID)
            If Not (m_current Is Nothing) Then
                ' Clicks are ignored until Updateheading has stored a node. Otherwise that node is
                ' asked to go to the clicked entry's name.
                m_current.GotoNode(target.name)
            End If
        End Sub

    End Class
End Namespace
