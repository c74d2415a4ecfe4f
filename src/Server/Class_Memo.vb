Imports System.IO

''' <summary>
''' One memo attachment on its way in (mode 1, upload) or out (mode 2, download), stored at
''' FileStorageFolder & ".\" & memo id & "_" & file name, of which only the last path part is kept.
''' Chunks travel as Base64 text. An upload opens the file for appending, so it resumes after what is
''' already stored; an earlier upload of the same file that is still registered (its connection lost)
''' is closed first. Close also takes the transfer out of MemoClassList, and a transfer closes itself
''' once the whole file has passed.
''' </summary>
Public Class Class_Memo
    Public Const ChunkSize As Integer = 8192

    Public FileCreateOpenFlag As Boolean
    Public InFileOffset As Long

    Private MemoKey As String
    Private FileSize As Long
    Private MemoFile As FileStream

    Public Sub New(ByVal Mode As Integer, ByVal MemoID As String, ByVal FileName As String, ByVal Size As Long)
        MemoKey = MemoID & "_" & FileName & "_" & Mode
        FileSize = Size
        Try
            Dim FilePath As String = ServerInfo.FileStorageFolder & ".\" & Path.GetFileName(MemoID & "_" & FileName)
            If Mode = 1 Then
                If MemoClassList.ContainsKey(MemoKey) Then MemoClassList(MemoKey).Close()
                Directory.CreateDirectory(ServerInfo.FileStorageFolder & ".\")
                MemoFile = New FileStream(FilePath, FileMode.Append, FileAccess.Write)
            Else
                MemoFile = New FileStream(FilePath, FileMode.Open, FileAccess.Read)
                FileSize = MemoFile.Length
            End If
            InFileOffset = MemoFile.Length
            FileCreateOpenFlag = True
        Catch ex As Exception
            FileCreateOpenFlag = False
        End Try
    End Sub

    Public Function FileDataWrite(ByVal Data As String) As Boolean
        Dim Buffer() As Byte = Convert.FromBase64String(Data)

        MemoFile.Write(Buffer, 0, Buffer.Length)
        MemoFile.Flush()
        InFileOffset = MemoFile.Length
        If InFileOffset < FileSize Then Return False

        Close()
        Return True
    End Function

    Public Function FileDataRead(ByVal Offset As Long, ByRef FileEnd As Boolean) As String
        Dim Buffer(CInt(Math.Max(0, Math.Min(ChunkSize, FileSize - Offset))) - 1) As Byte

        MemoFile.Seek(Offset, SeekOrigin.Begin)
        ReDim Preserve Buffer(MemoFile.Read(Buffer, 0, Buffer.Length) - 1)
        FileEnd = (Offset + Buffer.Length >= FileSize)
        If FileEnd Then Close()

        Return Convert.ToBase64String(Buffer)
    End Function

    Public Sub Close()
        If (MemoFile IsNot Nothing) Then MemoFile.Close()
        MemoFile = Nothing
        SyncLock MemoClassList
            MemoClassList.Remove(MemoKey)
        End SyncLock
    End Sub
End Class
