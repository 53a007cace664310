' Stand-in for Visual J#'s java.io, java.util and java.util.zip classes (vjslib), which cannot be had here.
' Only the members the program calls, handing on to System.IO and System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Namespace java.io
    Public Class InputStream
        Protected ReadOnly _stream As Stream

        Public Sub New(ByVal stream As Stream)
            _stream = stream
        End Sub

        ''' <summary>Reads up to len bytes into buf at off; -1 at the end of the stream.</summary>
        Public Function read(ByVal buf As SByte(), ByVal off As Integer, ByVal len As Integer) As Integer
            Dim bytes(len - 1) As Byte
            Dim count As Integer = _stream.Read(bytes, 0, len)
            ' A len of 0 gives -1 here, whereas Java's read returns 0 for it.
            If count <= 0 Then Return -1
            Buffer.BlockCopy(bytes, 0, buf, off, count)
            Return count
        End Function

        Public Sub close()
            _stream.Dispose()
        End Sub
    End Class

    Public Class OutputStream
        Protected _stream As Stream

        Public Sub New(ByVal stream As Stream)
            _stream = stream
        End Sub

        Public Overridable Sub write(ByVal buf As SByte(), ByVal off As Integer, ByVal len As Integer)
            Dim bytes(len - 1) As Byte
            Buffer.BlockCopy(buf, off, bytes, 0, len)
            _stream.Write(bytes, 0, len)
        End Sub

        Public Overridable Sub flush()
            If _stream.CanWrite Then _stream.Flush()
        End Sub

        Public Overridable Sub close()
            _stream.Dispose()
        End Sub
    End Class

    Public Class FileInputStream
        Inherits InputStream
        Public Sub New(ByVal path As String)
            MyBase.New(File.OpenRead(path))
        End Sub
    End Class

    Public Class FileOutputStream
        Inherits OutputStream
        Public Sub New(ByVal path As String)
            MyBase.New(File.Create(path))
        End Sub

        Friend ReadOnly Property BaseStream As Stream
            Get
                Return _stream
            End Get
        End Property
    End Class
End Namespace

Namespace java.util
    Public Interface Enumeration
        Function hasMoreElements() As Boolean
        Function nextElement() As Object
    End Interface
End Namespace

Namespace java.util.zip
    Public Class ZipEntry
        Private ReadOnly _name As String

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        Public Function getName() As String
            Return _name
        End Function

        Public Function isDirectory() As Boolean
            Return _name.EndsWith("/")
        End Function
    End Class

    Public Class ZipFile
        Private ReadOnly _archive As ZipArchive
        Private ReadOnly _entries As New List(Of ZipArchiveEntry)
        Private ReadOnly _path As String

        Public Sub New(ByVal path As String)
            _path = path
            _archive = New ZipArchive(File.OpenRead(path), ZipArchiveMode.Read)
            _entries.AddRange(_archive.Entries)
        End Sub

        ''' <summary>The entries in archive order, directory entries included.</summary>
        Public Function entries() As java.util.Enumeration
            Return New EntryEnumeration(_entries)
        End Function

        Public Function getEntry(ByVal name As String) As ZipEntry
            For Each e As ZipArchiveEntry In _entries
                If e.FullName = name Then Return New ZipEntry(name)
            Next
            Return Nothing
        End Function

        Public Function getInputStream(ByVal entry As ZipEntry) As java.io.InputStream
            Return New java.io.InputStream(_archive.GetEntry(entry.getName()).Open())
        End Function

        Public Function getName() As String
            Return _path
        End Function

        Public Sub close()
            _archive.Dispose()
        End Sub

        Private Class EntryEnumeration
            Implements java.util.Enumeration
            Private ReadOnly _list As List(Of ZipArchiveEntry)
            Private _next As Integer

            Public Sub New(ByVal list As List(Of ZipArchiveEntry))
                _list = list
            End Sub

            Public Function hasMoreElements() As Boolean Implements java.util.Enumeration.hasMoreElements
                Return _next < _list.Count
            End Function

            Public Function nextElement() As Object Implements java.util.Enumeration.nextElement
                _next += 1
                Return New ZipEntry(_list(_next - 1).FullName)
            End Function
        End Class
    End Class

    Public Class ZipOutputStream
        Inherits java.io.OutputStream
        Private ReadOnly _archive As ZipArchive
        Private _closed As Boolean

        Public Sub New(ByVal output As java.io.FileOutputStream)
            MyBase.New(Stream.Null)
            ' The archive leaves the FileOutputStream's stream open, so close here does not close
            ' that stream, unlike Java's ZipOutputStream.close.
            _archive = New ZipArchive(output.BaseStream, ZipArchiveMode.Create, True)
        End Sub

        Public Sub putNextEntry(ByVal entry As ZipEntry)
            closeEntry()
            ' Backslashes in the name become slashes, which Java's putNextEntry does not do. A
            ' repeated name is also accepted here, where Java throws a ZipException.
            _stream = _archive.CreateEntry(entry.getName().Replace("\", "/")).Open()
        End Sub

        Public Sub closeEntry()
            _stream.Dispose()
            _stream = Stream.Null
        End Sub

        ''' <summary>
        ''' Does nothing, whereas Java's flush pushes compressed data on to the underlying stream.
        ''' </summary>
        Public Overrides Sub flush()
        End Sub

        Public Overrides Sub close()
            If _closed Then Return
            closeEntry()
            _archive.Dispose()
            _closed = True
        End Sub
    End Class
End Namespace
