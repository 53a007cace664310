' Extracts entries from zip archives with the java.util.zip and java.io classes. CopyStream moves
' the bytes, the ZipFile overload of ExtractFile copies one named entry to a destination path, and
' the other methods open an archive, choose entries by name and call that overload.
' ExtractRandomMap picks one entry ending in /map and extracts it with its .grs, .net and .ply
' companions under fixed names.
Option Strict On
Option Explicit On

Friend Class FileHandlerPak
    Public Shared Sub CopyStream(ByVal FromStream As java.io.InputStream, ByVal ToStream As java.io.OutputStream)
        ' An upper bound of 8192 gives 8193 elements; the loop stops when read returns 0 or less,
        ' which includes the -1 end-of-stream value.
        Dim buffer(8192) As SByte
        Dim count As Integer = FromStream.read(buffer, 0, buffer.Length)
        Do While count > 0
            ToStream.write(buffer, 0, count)
            count = FromStream.read(buffer, 0, buffer.Length)
        Loop
    End Sub

    Public Shared Sub ReadAllMaps(ByVal fowfolder As String, ByVal filename As String, ByVal outputfolder As String)
        ' Folder and file name are joined without a separator, so fowfolder must end with one.
        ' Each entry whose name ends in map/multi/ is written to the outputfolder path itself.
        Dim zipfile As New java.util.zip.ZipFile(fowfolder & filename)
        Dim e As java.util.Enumeration = zipfile.entries()

        Do While e.hasMoreElements()
            Dim element As java.util.zip.ZipEntry = CType(e.nextElement(), java.util.zip.ZipEntry)
            Dim s As String = element.getName()

            If s.EndsWith("map/multi/") Then
                ExtractFile(zipfile, s, outputfolder)
            End If
        Loop


        zipfile.close()
    End Sub

    Public Shared Function ExtractRandomMap(ByVal map As Map, ByVal filename As String, ByVal outputfolder As String) As String
        Dim maplist As New ArrayList
        Dim s As String
        Dim zipfile As New java.util.zip.ZipFile(filename)
        Dim e As java.util.Enumeration = zipfile.entries()

        Do While e.hasMoreElements()
            Dim element As java.util.zip.ZipEntry = CType(e.nextElement(), java.util.zip.ZipEntry)
            Dim name As String = element.getName()
            If name.EndsWith("/map") Then
                maplist.Add(name)
            End If
        Loop

        ' The index comes from map.rand; when no entry ends in /map the list is empty and any
        ' index into it throws.
        Dim i As Integer = map.rand.Next(maplist.Count)

        s = maplist.Item(i).ToString

        ' Companions share the chosen name plus a suffix and land under outputfolder as map,
        ' map.grs, map.net and map.ply; a missing companion is skipped. The return value is the
        ' entry name inside the archive.
        ExtractFile(zipfile, s, outputfolder & "\map")
        ExtractFile(zipfile, s & ".grs", outputfolder & "\map.grs")
        ExtractFile(zipfile, s & ".net", outputfolder & "\map.net")
        ExtractFile(zipfile, s & ".ply", outputfolder & "\map.ply")

        zipfile.close()
        Return s
    End Function

    Public Shared Sub ExtractFile(ByVal filename As String, ByVal source As String, ByVal destination As String)
        Dim zipfile As New java.util.zip.ZipFile(filename)
        ' Finally closes the archive even when the copy throws.
        Try
            ExtractFile(zipfile, source, destination)
        Finally
            zipfile.close()
        End Try
    End Sub

    ''' <summary>
    ''' Copies entry source to destination, replacing any file there, and writes nothing when no
    ''' entry has that name. The passed ZipFile stays open, so callers can go on reading from it and
    ''' close it themselves.
    ''' </summary>
    Public Shared Sub ExtractFile(ByVal file As java.util.zip.ZipFile, ByVal source As String, ByVal destination As String)
        Dim entry As java.util.zip.ZipEntry = file.getEntry(source)
        If entry IsNot Nothing Then
            Dim inputstream As java.io.InputStream = file.getInputStream(entry)
            Try
                ' The inner Finally closes the output file before the outer one closes the entry
                ' stream, whether or not CopyStream throws.
                Dim fout As New java.io.FileOutputStream(destination)
                Try
                    CopyStream(inputstream, fout)
                Finally
                    fout.close()
                End Try

            Finally
                inputstream.close()
            End Try
        End If


        ' Also scans every entry and copies the first whose name equals source exactly, then
        ' stops.
        Dim e As java.util.Enumeration = file.entries()

        Do While e.hasMoreElements()
            Dim element As java.util.zip.ZipEntry = CType(e.nextElement(), java.util.zip.ZipEntry)
            If element.getName() = source Then
                Dim inputstream As java.io.InputStream = file.getInputStream(element)
                Try
                    Dim fout As New java.io.FileOutputStream(destination)
                    Try
                        CopyStream(inputstream, fout)
                    Finally
                        fout.close()
                    End Try
                Finally
                    inputstream.close()
                End Try

                Exit Do
            End If
        Loop
    End Sub

End Class
