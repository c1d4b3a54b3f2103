' Stand-in for the XP-style button control library (MyXPButton) that the designers use: a plain
' Button carrying the shape, style and image-position settings they set. It draws as a Button.
Namespace MyXPButton
    Public Class emunType
        Public Enum BtnShape
            Rectangle
        End Enum

        Public Enum XPStyle
            UnKnow
            Standard
            Office
            OfficeXP
            OpaqueOrange
            OpaqueLemon
            OpaqueBlue
            HighLite
            Bubble
            Popup
        End Enum
    End Class

    Public Class MyXPButton
        Inherits Button
        Private mShape As emunType.BtnShape = emunType.BtnShape.Rectangle
        Private mStyle As emunType.XPStyle = emunType.XPStyle.UnKnow
        Private mImageLocation As Point

        Public Property BtnShape() As emunType.BtnShape
            Get
                Return mShape
            End Get
            Set(ByVal Value As emunType.BtnShape)
                mShape = Value
            End Set
        End Property

        Public Property BtnStyle() As emunType.XPStyle
            Get
                Return mStyle
            End Get
            Set(ByVal Value As emunType.XPStyle)
                mStyle = Value
            End Set
        End Property

        Public Property AdjustImageLocation() As Point
            Get
                Return mImageLocation
            End Get
            Set(ByVal Value As Point)
                mImageLocation = Value
            End Set
        End Property
    End Class
End Namespace
