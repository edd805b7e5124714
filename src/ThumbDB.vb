Imports System.IO

Namespace ThumbDBLib
    ''' <summary>Reads the names and thumbnails that a Windows thumbs.db holds.</summary>
    Public Class ThumbDB
        Private ReadOnly DbPath As String
        Private ReadOnly Ids As New Dictionary(Of String, UInteger)

        Public Sub New(ByVal path As String)
            DbPath = path
            Using root = OpenMcdf.RootStorage.OpenRead(path), reader As New BinaryReader(root.OpenStream("Catalog"))
                reader.BaseStream.Position = reader.ReadUInt16()
                While reader.BaseStream.Position < reader.BaseStream.Length
                    ' Each entry: its length, id, a FILETIME, then the NUL-ended UTF-16 name.
                    Dim entry As Byte() = reader.ReadBytes(reader.ReadInt32() - 4)
                    Dim name As String = Text.Encoding.Unicode.GetString(entry, 12, entry.Length - 12).Split(ChrW(0))(0)
                    Ids(name) = BitConverter.ToUInt32(entry, 0)
                End While
            End Using
        End Sub

        Public Function GetThumbfiles() As IEnumerable(Of String)
            Return Ids.Keys
        End Function

        Public Function GetThumbData(ByVal name As String) As Byte()
            ' A thumbnail's stream is named by its id's digits reversed; the image follows its header.
            Using root = OpenMcdf.RootStorage.OpenRead(DbPath), reader As New BinaryReader(root.OpenStream(StrReverse(Ids(name).ToString)))
                reader.BaseStream.Position = reader.ReadInt32()
                Return reader.ReadBytes(CInt(reader.BaseStream.Length - reader.BaseStream.Position))
            End Using
        End Function
    End Class
End Namespace
