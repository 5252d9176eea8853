' Replaces the VB6 compatibility library (Microsoft.VisualBasic.Compatibility) here, where it is
' not to be had: only the two conversions that the add-ins call, written for this project.
Imports System.Drawing

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ' Turns an icon into an OLE picture of the icon type.
        Public Function IconToIPicture(ByVal icon As Icon) As stdole.IPictureDisp
            Return New Picture(Picture.PICTYPE_ICON, icon.Handle, icon.Size)
        End Function

        ' Turns an image into an OLE picture of the bitmap type.
        Public Function ImageToIPictureDisp(ByVal image As Image) As stdole.IPictureDisp
            Return New Picture(Picture.PICTYPE_BITMAP, New Bitmap(image).GetHbitmap(), image.Size)
        End Function

    End Module

    ' A picture as OLE reports it: its type, its handle, and its size in HIMETRIC (0.01 mm).
    Friend Class Picture
        Implements stdole.IPictureDisp

        Friend Const PICTYPE_BITMAP As Short = 1
        Friend Const PICTYPE_ICON As Short = 3

        Private ReadOnly m_type As Short
        Private ReadOnly m_handle As IntPtr
        Private ReadOnly m_width As Integer
        Private ReadOnly m_height As Integer

        Friend Sub New(ByVal type As Short, ByVal handle As IntPtr, ByVal pixels As Size)
            m_type = type
            m_handle = handle
            m_width = ToHimetric(pixels.Width)
            m_height = ToHimetric(pixels.Height)
        End Sub

        ' 2540 HIMETRIC make an inch, which holds 96 pixels on the screen.
        Private Shared Function ToHimetric(ByVal pixels As Integer) As Integer
            Return CInt(Math.Round(pixels * 2540 / 96))
        End Function

        ' An OLE_HANDLE is 32 bits wide, so the low half of the handle is reported.
        Public ReadOnly Property Handle As Integer Implements stdole.IPictureDisp.Handle
            Get
                Return BitConverter.ToInt32(BitConverter.GetBytes(m_handle.ToInt64()), 0)
            End Get
        End Property

        Public Property hPal As Integer Implements stdole.IPictureDisp.hPal

        Public ReadOnly Property Type As Short Implements stdole.IPictureDisp.Type
            Get
                Return m_type
            End Get
        End Property

        Public ReadOnly Property Width As Integer Implements stdole.IPictureDisp.Width
            Get
                Return m_width
            End Get
        End Property

        Public ReadOnly Property Height As Integer Implements stdole.IPictureDisp.Height
            Get
                Return m_height
            End Get
        End Property

        ' Nothing here draws the pictures.
        Public Sub Render(ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer,
                          ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal cxSrc As Integer, ByVal cySrc As Integer,
                          ByVal prcWBounds As IntPtr) Implements stdole.IPictureDisp.Render
            Throw New NotSupportedException()
        End Sub

    End Class

End Namespace
