''' <summary>
''' A custom-painted header strip that stretches an optional background image over the client area.
''' It draws the application name in small bold Verdana at the top right and the header text at
''' (16,16). Setting the image, the header text or the application name invalidates the control, so
''' it repaints at once. The two color setters do not, so a new color appears only at the next
''' repaint. AppName falls back to NavBase.Program.Instance.Appname while no own name is set. The
''' properties are hidden from the designer property grid and from designer serialization.
''' </summary>
Public Class HeaderStrip

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected m_ImageStrip As Image
    Protected m_HeaderText As String
    Protected m_HeaderForeground As Color


    Protected m_AppName As String
    Protected m_AppNameForeground As Color


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' In design mode only the base painting runs, so AppName's fallback to
        ' NavBase.Program.Instance is not reached there.
        If Me.DesignMode Then
            Return
        End If

        If Not (m_ImageStrip Is Nothing) Then
            ' Drawing into ClientRectangle scales the image to the control's full size.
            e.Graphics.DrawImage(m_ImageStrip, Me.ClientRectangle)
        End If


        If Not String.IsNullOrEmpty(Me.AppName) Then
            Using f As New Font("Verdana", 8.25, FontStyle.Bold), b As New SolidBrush(m_AppNameForeground)
                ' The measured width right-aligns the name with a 5 pixel margin. For example,
                ' ClientSize.Width 300 and a string width of 80 give x = 300 - 80 - 5 = 215.
                Dim stringSize As SizeF = e.Graphics.MeasureString(Me.AppName, f)

                e.Graphics.DrawString(Me.AppName, f,
                b,
                Me.ClientSize.Width - stringSize.Width - 5,
                              0)
            End Using
        End If


        Using f As New Font("Verdana", 10, FontStyle.Bold), b As New SolidBrush(m_HeaderForeground)
            e.Graphics.DrawString(m_HeaderText, f,
                b,
                16,
                              16)
        End Using

    End Sub

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property ImageStrip() As Image
        Get
            Return m_ImageStrip
        End Get
        Set(ByVal value As Image)
            m_ImageStrip = value
            ' The minimum height follows the image height, with a fixed minimum width of 60.
            ' Setting Nothing keeps the previous MinimumSize.
            If Not (value Is Nothing) Then MinimumSize = New Size(60, value.Height)
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property HeaderText() As String
        Get
            Return m_HeaderText
        End Get
        Set(ByVal value As String)
            m_HeaderText = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property HeaderForeground() As Color
        Get
            Return m_HeaderForeground
        End Get
        Set(ByVal value As Color)
            ' No Invalidate here, so the new color shows only at the next paint.
            m_HeaderForeground = value
        End Set
    End Property


    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property AppNameForeground() As Color
        Get
            Return m_AppNameForeground
        End Get
        Set(ByVal value As Color)
            m_AppNameForeground = value
        End Set
    End Property


    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property AppName() As String
        Get
            ' Both Nothing and an empty name fall back to the program-wide name, so setting ""
            ' restores the default.
            If m_AppName Is Nothing OrElse m_AppName = "" Then
                Return NavBase.Program.Instance.Appname
            Else
                Return m_AppName
            End If
        End Get
        Set(ByVal value As String)
            m_AppName = value
            Invalidate()
        End Set
    End Property
End Class
