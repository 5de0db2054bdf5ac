Imports System.IO

''' <summary>
''' Writes a text file in a folder. The file is path + "\" + file, the same name the favourites
''' readers load, so setPath and setFile must both run before the other members.
''' </summary>
Public Class filesystem
    Private path As String = ""
    Private file As String = ""
    Private writer As StreamWriter

    Public Sub setPath(ByVal path As String)
        Me.path = path
    End Sub

    Public Sub setFile(ByVal file As String)
        Me.file = file
    End Sub

    Public Function pathExist() As Boolean
        Return Directory.Exists(path)
    End Function

    Public Sub createDir()
        Directory.CreateDirectory(path)
    End Sub

    Public Function fileExist() As Boolean
        Return System.IO.File.Exists(path + "\" + file)
    End Function

    ''' <summary>
    ''' Creates the file, or empties it when it exists, and keeps it open for write.
    ''' </summary>
    Public Sub createFile()
        writer = New StreamWriter(path + "\" + file, False, New System.Text.UTF8Encoding(False))
    End Sub

    ''' <summary>
    ''' Appends text as given; callers add their own line breaks.
    ''' </summary>
    Public Sub write(ByVal text As String)
        writer.Write(text)
    End Sub

    Public Sub close()
        writer.Close()
    End Sub

End Class
