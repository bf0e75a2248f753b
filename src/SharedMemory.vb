Imports System.IO
Imports System.IO.MemoryMappedFiles
Imports System.Text

''' <summary>
''' Memory shared with another program, which writes into it. Under Mono a named memory-mapped
''' file is private to the process that made it, so the map is backed by a file in the temp
''' folder named after the map (Open("NORNENEX") maps &lt;temp&gt;/NORNENEX).
''' Layout, for the writer: bytes 0 to 3 hold the length in bytes of the text as a little-endian
''' Int32, and the text follows from byte 4 in UTF-8, at most Capacity - 4 bytes. A length of 0
''' means no data. The map's life ends with its last user on Windows; here the writer deletes
''' the file when it no longer needs the text.
''' </summary>
Public Class SharedMemory

    Public Const Capacity As Integer = 1024
    Private View As MemoryMappedViewAccessor

    Public Sub Open(ByVal name As String)
        Dim map As MemoryMappedFile = MemoryMappedFile.CreateFromFile( _
            Path.Combine(Path.GetTempPath(), name), FileMode.OpenOrCreate, Nothing, Capacity)
        View = map.CreateViewAccessor()
    End Sub

    Public ReadOnly Property DataExists() As Boolean
        Get
            Return View IsNot Nothing AndAlso View.ReadInt32(0) > 0
        End Get
    End Property

    ''' <summary>
    ''' The text, left in the memory.
    ''' </summary>
    Public Function Peek() As String
        Dim length As Integer = Math.Min(View.ReadInt32(0), Capacity - 4)
        Dim data(length - 1) As Byte
        View.ReadArray(4, data, 0, length)
        Return Encoding.UTF8.GetString(data)
    End Function

End Class
