' Stands in for Dart PowerTCP Zip (Dart.PowerTCP.Zip): the Archive and ArchiveItem members that
' ZipFile.vb and frmMain.LoadTabsAndPasses.vb call, doing the zip work through System.IO.Compression.

Namespace Global.Dart.PowerTCP.Zip

    Public Class Archive
        Inherits System.Collections.ObjectModel.Collection(Of ArchiveItem)

        ' Reads the entries of the zip in the stream; the stream must stay open until Unzip is done.
        Public Sub Open(ByVal stream As System.IO.Stream)
            Clear()
            For Each e As System.IO.Compression.ZipArchiveEntry In New System.IO.Compression.ZipArchive(stream, System.IO.Compression.ZipArchiveMode.Read, True).Entries
                Add(New ArchiveItem(e))
            Next
        End Sub

        ' Writes every opened entry under the folder, creating folders and replacing existing files.
        Public Sub Unzip(ByVal destination As String)
            For Each ai As ArchiveItem In Me
                If ai.Entry Is Nothing Then Continue For
                Dim sTarget As String = System.IO.Path.Combine(destination, ai.Name)
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sTarget))
                If ai.Entry.Name = "" Then Continue For
                Using src As System.IO.Stream = ai.Entry.Open(), dst As System.IO.Stream = System.IO.File.Create(sTarget)
                    src.CopyTo(dst)
                End Using
            Next
        End Sub

        ' Writes the added files, each under its own name, into a new zip file.
        Public Sub Zip(ByVal fileName As String)
            Using arc As New System.IO.Compression.ZipArchive(System.IO.File.Create(fileName), System.IO.Compression.ZipArchiveMode.Create)
                For Each ai As ArchiveItem In Me
                    Using src As System.IO.Stream = System.IO.File.OpenRead(ai.SourceFile), dst As System.IO.Stream = arc.CreateEntry(ai.Name).Open()
                        src.CopyTo(dst)
                    End Using
                Next
            End Using
        End Sub

    End Class

    Public Class ArchiveItem
        Public Property Name As String
        Friend ReadOnly SourceFile As String
        Friend ReadOnly Entry As System.IO.Compression.ZipArchiveEntry

        ' The entry takes the file's name without its folder.
        Public Sub New(ByVal fileName As String)
            SourceFile = fileName
            Name = fileName.Split("\"c, "/"c).Last()
        End Sub

        Friend Sub New(ByVal e As System.IO.Compression.ZipArchiveEntry)
            Entry = e
            Name = e.FullName
        End Sub
    End Class

End Namespace
