' Stand-in for the DevExpress WinForms controls that Check-In Monitor's forms are built from. No
' registry serves them, so this file holds only the members the program calls, on System.Windows.Forms.

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Office2003
    End Enum

    Public Class UserLookAndFeel
        ''' <summary>
        ''' Style is only stored and nothing here reads it, so the controls keep the plain WinForms
        ''' look. In DevExpress, a Style set with UseDefaultLookAndFeel False changes how the
        ''' control is painted.
        ''' </summary>
        Public Property Style As LookAndFeelStyle
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace

Namespace DevExpress.Utils
    Public Enum Locations
        Top
    End Enum

    ' The text options map onto GDI+'s StringFormat; each one's 0 is its default.
    Public Enum HorzAlignment
        Near = StringAlignment.Near
        Far = StringAlignment.Far
    End Enum

    Public Enum VertAlignment
        Top = StringAlignment.Near
    End Enum

    Public Enum WordWrap
        NoWrap
        Wrap
    End Enum

    Public Enum Trimming
        None = StringTrimming.None
        EllipsisCharacter = StringTrimming.EllipsisCharacter
    End Enum

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
        Public Property Trimming As Trimming
    End Class

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class AppearanceObject
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color = SystemColors.ControlText
        Public Property Font As Font = Control.DefaultFont
        Public Property GradientMode As LinearGradientMode
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions

        Friend Sub ApplyTo(control As Control)
            ' Only BackColor is carried over to the control. DevExpress also applies the
            ' appearance's ForeColor and Font when their Use options are set, and this stub never
            ' does.
            If Options.UseBackColor Then control.BackColor = BackColor
        End Sub

        Public Sub DrawString(cache As GraphicsCache, text As String, bounds As Rectangle, Optional ellipsis As Boolean = False)
            Using format As New StringFormat, brush As New SolidBrush(ForeColor)
                format.Alignment = CType(TextOptions.HAlignment, StringAlignment)
                format.LineAlignment = CType(TextOptions.VAlignment, StringAlignment)
                format.Trimming = If(ellipsis, StringTrimming.EllipsisCharacter, CType(TextOptions.Trimming, StringTrimming))
                If TextOptions.WordWrap = WordWrap.NoWrap Then format.FormatFlags = StringFormatFlags.NoWrap
                cache.Graphics.DrawString(text, Font, brush, bounds, format)
            End Using
        End Sub
    End Class

    Public Class GraphicsCache
        Public ReadOnly Property Graphics As Graphics

        Public Sub New(graphics As Graphics)
            Me.Graphics = graphics
        End Sub
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Friend ReadOnly List As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Images As ImageList.ImageCollection
            Get
                Return List.Images
            End Get
        End Property

        Public WriteOnly Property ImageStream As ImageCollectionStreamer
            Set(value As ImageCollectionStreamer)
                List.Images.AddRange(value.Images.ToArray())
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' The images as a resource holds them: one PNG strip of square images side by side.
    <TypeConverter(GetType(ImageCollectionStreamer.Converter))>
    Public Class ImageCollectionStreamer
        Friend ReadOnly Images As New List(Of Image)

        Public Sub New(data As Byte())
            Using strip As New Bitmap(New IO.MemoryStream(data))
                For left As Integer = 0 To strip.Width - strip.Height Step strip.Height
                    Images.Add(strip.Clone(New Rectangle(left, 0, strip.Height, strip.Height), strip.PixelFormat))
                Next
            End Using
        End Sub

        Public Class Converter
            Inherits TypeConverter

            Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
                Return sourceType Is GetType(Byte())
            End Function

            Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
                Return New ImageCollectionStreamer(CType(value, Byte()))
            End Function
        End Class
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum PictureSizeMode
        Zoom = PictureBoxSizeMode.Zoom
    End Enum

    Public Enum BorderStyles
        Office2003
    End Enum
End Namespace

Namespace DevExpress.XtraEditors
    Public Enum ImageLocation
        TopCenter
    End Enum

    ' None, the only mode the forms use, keeps the designer's size.
    Public Enum LabelAutoSizeMode
        None
    End Enum

    Public Class FormIconOptions
        Private ReadOnly _form As Form

        Friend Sub New(form As Form)
            _form = form
        End Sub

        Public Property Icon As Icon
            Get
                Return _form.Icon
            End Get
            Set(value As Icon)
                _form.Icon = value
            End Set
        End Property
    End Class

    Public Class XtraForm
        Inherits Form

        Public ReadOnly Property IconOptions As New FormIconOptions(Me)
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel
    End Class

    Public Class XtraScrollableControl
        Inherits Panel

        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        ''' <summary>
        ''' Stored only: this stub never raises a Scroll event for the mouse wheel, unlike
        ''' DevExpress, which does when this is True.
        ''' </summary>
        Public Property FireScrollEventOnMouseWheel As Boolean

        Public Sub New()
            AutoScroll = True
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Appearance.ApplyTo(Me)
        End Sub
    End Class

    Public Class GroupObjectInfoArgs
        Public ReadOnly Property AppearanceCaption As Utils.AppearanceObject

        Friend Sub New(appearanceCaption As Utils.AppearanceObject)
            Me.AppearanceCaption = appearanceCaption
        End Sub
    End Class

    Public Class GroupCaptionCustomDrawEventArgs
        Inherits EventArgs

        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Cache As Utils.GraphicsCache
        Public ReadOnly Property CaptionBounds As Rectangle
        Public ReadOnly Property Info As GroupObjectInfoArgs

        Friend Sub New(graphics As Graphics, captionBounds As Rectangle, info As GroupObjectInfoArgs)
            Me.Graphics = graphics
            Cache = New Utils.GraphicsCache(graphics)
            Me.CaptionBounds = captionBounds
            Me.Info = info
        End Sub
    End Class

    Public Class GroupControl
        Inherits Panel
        Implements ISupportInitialize

        Private Const CaptionHeight As Integer = 21

        Public Event CustomDrawCaption(sender As Object, e As GroupCaptionCustomDrawEventArgs)

        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        Public ReadOnly Property AppearanceCaption As New Utils.AppearanceObject
        Public Property CaptionLocation As Utils.Locations
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Appearance.ApplyTo(Me)
        End Sub

        ' The CustomDrawCaption handler sets the caption's colours and draws on it, so it draws into a
        ' layer first, which goes over the caption once the caption is painted in those colours.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim bounds As New Rectangle(0, 0, Width, CaptionHeight)
            Using layer As New Bitmap(bounds.Width, bounds.Height), layerGraphics As Graphics = Graphics.FromImage(layer)
                RaiseEvent CustomDrawCaption(Me, New GroupCaptionCustomDrawEventArgs(layerGraphics, bounds, New GroupObjectInfoArgs(AppearanceCaption)))
                Using brush As New LinearGradientBrush(bounds, AppearanceCaption.BackColor, AppearanceCaption.BackColor2, AppearanceCaption.GradientMode)
                    e.Graphics.FillRectangle(brush, bounds)
                End Using
                AppearanceCaption.DrawString(New Utils.GraphicsCache(e.Graphics), Text, Rectangle.Inflate(bounds, -4, -4))
                e.Graphics.DrawImage(layer, 0, 0)
            End Using
            Using pen As New Pen(Appearance.BorderColor)
                e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
            End Using
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemPictureEdit
        Implements ISupportInitialize

        Private ReadOnly _owner As PictureEdit

        Public Property NullText As String
        Public Property [ReadOnly] As Boolean
        ''' <summary>
        ''' ReadOnly and ShowMenu are stored but ignored, because a PictureBox neither takes edits
        ''' nor shows a menu. DevExpress's PictureEdit shows its context menu when ShowMenu is True
        ''' and accepts new images unless ReadOnly is set.
        ''' </summary>
        Public Property ShowMenu As Boolean
        Public Property SizeMode As Controls.PictureSizeMode

        Friend Sub New(owner As PictureEdit)
            _owner = owner
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _owner.SizeMode = CType(SizeMode, PictureBoxSizeMode)
        End Sub
    End Class

    Public Class PictureEdit
        Inherits PictureBox

        Public ReadOnly Property Properties As New RepositoryItemPictureEdit(Me)

        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            MyBase.OnPaint(pe)
            If Image Is Nothing Then
                TextRenderer.DrawText(pe.Graphics, Properties.NullText, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub
    End Class

    Public Class LabelControl
        Inherits Label

        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        Public Property AutoSizeMode As LabelAutoSizeMode

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Appearance.DrawString(New Utils.GraphicsCache(e.Graphics), Text, ClientRectangle, AutoEllipsis)
        End Sub
    End Class

    ' Its Appearance is not applied: a transparent button makes Invalidate repaint the parent too, and the
    ' card's caption handler invalidates the button on each paint.
    Public Class SimpleButton
        Inherits Button

        Private ReadOnly _toolTip As New ToolTip

        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        ''' <summary>
        ''' Stored but not applied: the button is always flat with no border, whatever style is set,
        ''' while DevExpress paints the border style that is chosen.
        ''' </summary>
        Public Property ButtonStyle As Controls.BorderStyles
        Public Property ImageLocation As ImageLocation

        Public Sub New()
            FlatStyle = FlatStyle.Flat
            FlatAppearance.BorderSize = 0
        End Sub

        Public Shadows WriteOnly Property ImageList As Utils.ImageCollection
            Set(value As Utils.ImageCollection)
                MyBase.ImageList = value.List
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _toolTip.GetToolTip(Me)
            End Get
            Set(value As String)
                _toolTip.SetToolTip(Me, value)
            End Set
        End Property
    End Class
End Namespace
