' Stand-in for SFML.Net's graphics module (SFML.Graphics): a renderer that draws nothing. Colours,
' rectangles and transforms keep the values they are given; textures know the size and pixels of
' the image they were made from (decoded with System.Drawing), and images save as real files.
Imports SFML.System

Namespace SFML.Graphics

    Public Structure Color
        Public R As Byte
        Public G As Byte
        Public B As Byte
        Public A As Byte

        Public Shared ReadOnly Black As New Color(0, 0, 0, 255)
        Public Shared ReadOnly White As New Color(255, 255, 255, 255)
        Public Shared ReadOnly Red As New Color(255, 0, 0, 255)
        Public Shared ReadOnly Blue As New Color(0, 0, 255, 255)
        Public Shared ReadOnly Cyan As New Color(0, 255, 255, 255)

        Public Sub New(red As Byte, green As Byte, blue As Byte, alpha As Byte)
            R = red
            G = green
            B = blue
            A = alpha
        End Sub

        Public Sub New(color As Color)
            Me.New(color.R, color.G, color.B, color.A)
        End Sub

        Public Shared Operator =(left As Color, right As Color) As Boolean
            Return left.R = right.R AndAlso left.G = right.G AndAlso left.B = right.B AndAlso left.A = right.A
        End Operator

        Public Shared Operator <>(left As Color, right As Color) As Boolean
            Return Not left = right
        End Operator
    End Structure

    Public Structure IntRect
        Public Left As Integer
        Public Top As Integer
        Public Width As Integer
        Public Height As Integer

        Public Sub New(left As Integer, top As Integer, width As Integer, height As Integer)
            Me.Left = left
            Me.Top = top
            Me.Width = width
            Me.Height = height
        End Sub
    End Structure

    Public Structure FloatRect
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Height As Single

        Public Sub New(left As Single, top As Single, width As Single, height As Single)
            Me.Left = left
            Me.Top = top
            Me.Width = width
            Me.Height = height
        End Sub

        Public Sub New(position As Vector2f, size As Vector2f)
            Me.New(position.X, position.Y, size.X, size.Y)
        End Sub
    End Structure

    Public Enum BlendMode
        Alpha
        Add
        Multiply
        None
    End Enum

    Public Structure RenderStates
        Private ReadOnly blend As BlendMode

        Public Sub New(blendMode As BlendMode)
            blend = blendMode
        End Sub
    End Structure

    ''' <summary>
    ''' Anything a window or render texture can be asked to draw.
    ''' </summary>
    Public Interface Drawable
    End Interface

    Public Class Transformable
        Inherits ObjectBase

        Public Property Position As Vector2f
        Public Property Scale As Vector2f = New Vector2f(1, 1)
        Public Property Rotation As Single
        Public Property Origin As Vector2f
    End Class

    Public MustInherit Class Shape
        Inherits Transformable
        Implements Drawable

        Public Property FillColor As Color = Color.White
        Public Property OutlineColor As Color = Color.White
    End Class

    Public Class CircleShape
        Inherits Shape

        Public Property Radius As Single

        Public Sub New(radius As Single)
            Me.Radius = radius
        End Sub
    End Class

    ''' <summary>
    ''' An image held for drawing. It keeps the encoded image it was made from (Nothing when it is
    ''' blank) and decodes it again when its pixels are asked for.
    ''' </summary>
    Public Class Texture
        Inherits ObjectBase

        Private ReadOnly width As UInteger
        Private ReadOnly height As UInteger
        Private encoded As Byte()

        Public Property Smooth As Boolean

        ''' <summary>
        ''' Reads the whole stream, from its start when it can seek, and throws
        ''' LoadingFailedException when it holds no image.
        ''' </summary>
        Public Sub New(stream As IO.Stream)
            Dim bytes As New IO.MemoryStream()
            If stream.CanSeek Then stream.Position = 0
            stream.CopyTo(bytes)
            encoded = bytes.ToArray()
            Try
                Using decoded = Drawing.Image.FromStream(New IO.MemoryStream(encoded))
                    width = CUInt(decoded.Width)
                    height = CUInt(decoded.Height)
                End Using
            Catch ex As Exception
                Throw New LoadingFailedException("texture", ex)
            End Try
        End Sub

        Public Sub New(copy As Texture)
            width = copy.width
            height = copy.height
            encoded = copy.encoded
            Smooth = copy.Smooth
        End Sub

        Public Sub New(width As UInteger, height As UInteger)
            Me.width = width
            Me.height = height
        End Sub

        Public ReadOnly Property Size As Vector2u
            Get
                Return New Vector2u(width, height)
            End Get
        End Property

        ''' <summary>
        ''' Takes the window's contents; the window draws nothing, so the texture is left blank.
        ''' </summary>
        Public Sub Update(window As RenderWindow)
            encoded = Nothing
        End Sub

        Public Function CopyToImage() As Image
            If encoded Is Nothing Then Return New Image(New Bitmap(CInt(width), CInt(height)))
            Using decoded = Drawing.Image.FromStream(New IO.MemoryStream(encoded))
                Return New Image(New Bitmap(decoded))
            End Using
        End Function
    End Class

    Public Class Image
        Inherits ObjectBase

        Private ReadOnly pixels As Bitmap

        Friend Sub New(pixels As Bitmap)
            Me.pixels = pixels
        End Sub

        Public ReadOnly Property Size As Vector2u
            Get
                Return New Vector2u(CUInt(pixels.Width), CUInt(pixels.Height))
            End Get
        End Property

        Public Function GetPixel(x As UInteger, y As UInteger) As Color
            Dim p = pixels.GetPixel(CInt(x), CInt(y))
            Return New Color(p.R, p.G, p.B, p.A)
        End Function

        ''' <summary>
        ''' Writes the image in the format its extension names (.png, .jpg/.jpeg, .bmp); False when
        ''' it can't be written.
        ''' </summary>
        Public Function SaveToFile(filename As String) As Boolean
            Dim format As Imaging.ImageFormat
            Select Case IO.Path.GetExtension(filename).ToLowerInvariant()
                Case ".png" : format = Imaging.ImageFormat.Png
                Case ".jpg", ".jpeg" : format = Imaging.ImageFormat.Jpeg
                Case ".bmp" : format = Imaging.ImageFormat.Bmp
                Case Else : Return False
            End Select
            Try
                ' Through a managed stream, so that Mono's path mapping (MONO_IOMAP) applies to the name.
                Using file = IO.File.Create(filename)
                    pixels.Save(file, format)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Overrides Sub Dispose()
            pixels.Dispose()
        End Sub
    End Class

    Public Class Sprite
        Inherits Transformable
        Implements Drawable

        Public Property Texture As Texture
        Public Property TextureRect As IntRect
        Public Property Color As Color = Color.White

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The sprite shows the whole texture until TextureRect is set.
        ''' </summary>
        Public Sub New(texture As Texture)
            Me.Texture = texture
            TextureRect = New IntRect(0, 0, CInt(texture.Size.X), CInt(texture.Size.Y))
        End Sub
    End Class

    Public Class Font
        Inherits ObjectBase

        Public Sub New(filename As String)
            If Not IO.File.Exists(filename) Then Throw New LoadingFailedException("font " & filename)
        End Sub
    End Class

    Public Class Text
        Inherits Transformable
        Implements Drawable

        <Flags>
        Public Enum Styles
            Regular = 0
            Bold = 1
            Italic = 2
        End Enum

        Private ReadOnly font As Font

        Public Property DisplayedString As String
        Public Property CharacterSize As UInteger = 30
        Public Property Style As Styles
        Public Property FillColor As Color = Color.White
        Public Property OutlineColor As Color = Color.Black
        Public Property OutlineThickness As Single

        Public Sub New(str As String, font As Font)
            DisplayedString = str
            Me.font = font
        End Sub

        Public Sub New(str As String, font As Font, characterSize As UInteger)
            Me.New(str, font)
            Me.CharacterSize = characterSize
        End Sub

        ''' <summary>
        ''' An estimate with no glyphs to measure: each character half the character size wide, each
        ''' line one character size high. Empty without a font or text.
        ''' </summary>
        Public Function GetLocalBounds() As FloatRect
            If font Is Nothing OrElse String.IsNullOrEmpty(DisplayedString) Then Return New FloatRect(0, 0, 0, 0)
            Dim lines = DisplayedString.Split(ChrW(10))
            Dim longest = lines.Max(Function(line) line.Length)
            Return New FloatRect(0, 0, longest * CharacterSize * 0.5F, lines.Length * CharacterSize)
        End Function
    End Class

    Public Class View
        Inherits ObjectBase

        Private ReadOnly area As FloatRect

        Public Sub New(viewRect As FloatRect)
            area = viewRect
        End Sub
    End Class

    ''' <summary>
    ''' An off-screen target that draws nothing; its texture stays blank at the size it was made.
    ''' </summary>
    Public Class RenderTexture
        Inherits ObjectBase

        Public ReadOnly Property Texture As Texture

        Public Sub New(width As UInteger, height As UInteger)
            Texture = New Texture(width, height)
        End Sub

        Public Sub Clear(color As Color)
        End Sub

        Public Sub Draw(drawable As Drawable)
        End Sub

        Public Sub Draw(drawable As Drawable, states As RenderStates)
        End Sub

        Public Sub Display()
        End Sub
    End Class

    ''' <summary>
    ''' A window over a WinForms control (see SFML.Window.Window) that draws nothing.
    ''' </summary>
    Public Class RenderWindow
        Inherits SFML.Window.Window

        Public Sub New(handle As IntPtr)
            MyBase.New(handle)
        End Sub

        Public Sub Clear(color As Color)
        End Sub

        Public Sub Draw(drawable As Drawable)
        End Sub

        Public Sub Draw(drawable As Drawable, states As RenderStates)
        End Sub

        Public Sub SetView(view As View)
        End Sub
    End Class

End Namespace
