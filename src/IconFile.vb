Imports System.IO

''' <summary>
''' Reads the images of an icon file (.ico): one IconImage per entry of its directory.
''' </summary>
Public Class IconFile
    Private m_entries As New List(Of IconImage)

    Public Sub New(ByVal filename As String)
        Dim data As Byte() = File.ReadAllBytes(filename)
        Dim count As Integer = BitConverter.ToUInt16(data, 4)
        For i As Integer = 0 To count - 1
            ' Each 16-byte directory entry ends with the image's size and offset in the file.
            Dim entry As Integer = 6 + 16 * i
            Dim size As Integer = BitConverter.ToInt32(data, entry + 8)
            Dim offset As Integer = BitConverter.ToInt32(data, entry + 12)
            Dim image(6 + 16 + size - 1) As Byte
            ' A one-image icon file: its header, this entry pointing at offset 22, the image data.
            Array.Copy(data, 0, image, 0, 4)
            image(4) = 1
            Array.Copy(data, entry, image, 6, 12)
            BitConverter.GetBytes(22).CopyTo(image, 18)
            Array.Copy(data, offset, image, 22, size)
            m_entries.Add(New IconImage(image))
        Next
    End Sub

    Public ReadOnly Property Entries() As List(Of IconImage)
        Get
            Return m_entries
        End Get
    End Property
End Class

''' <summary>
''' One image of an icon file, kept as a one-image icon file of its own.
''' </summary>
Public Class IconImage
    Private m_data As Byte()

    Public Sub New(ByVal data As Byte())
        m_data = data
    End Sub

    Public ReadOnly Property Icon() As Icon
        Get
            Return New Icon(New MemoryStream(m_data))
        End Get
    End Property
End Class
