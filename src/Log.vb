''' <summary>
''' Appends timestamped lines to a log file in the running executable's folder, and keeps that file
''' from growing without bound. The type-based AddEntry gets its path from GetFilename, which
''' returns an empty string for Debug entries unless Engine.Debug is set, so those entries are
''' dropped. The filename-based AddEntry first checks the file's size. Above 40 KB it writes a
''' shrink marker and then the file's last 20 KB to a temp file, which replaces the log. It then
''' appends the new line. Errors while shrinking or writing are swallowed.
''' </summary>
Public Class Log
    Private Const ModuleName As String = "UpdateCenter"
    Private Const MaxLogSize As Integer = 40
    Private Const ShrinkLogTo As Integer = 20

    Enum TypeEnum
        Debug = 0
        General = 1
        Normal = General
    End Enum


    Public Shared Sub AddEntry(ByVal filename As String, ByVal text As String)
        Dim value As String = "[" & Now() & "] " & text

        'Check size of file, and if too big, shrink it to 20k
        If System.IO.File.Exists(filename) Then
            Dim fInfo As New System.IO.FileInfo(filename)
            Dim iFileSize As Integer = 0
            iFileSize = fInfo.Length
            fInfo = Nothing


            ' Integer division by 1024 means a shrink starts only at 41 KB or more; for example,
            ' 41,984 bytes gives 41, which is greater than 40.
            If iFileSize \ 1024 > MaxLogSize Then
                Dim fs As System.IO.FileStream = Nothing
                Dim fs2 As System.IO.FileStream = Nothing
                Try
                    Dim buf() As Byte

                    Dim tempfile As String = System.IO.Path.GetTempFileName

                    buf = System.Text.Encoding.ASCII.GetBytes("---------------------- LOG SHRINK @ " & CStr(Now) & " ----------------------" & vbCrLf)

                    fs2 = New System.IO.FileStream(tempfile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    fs2.Write(buf, 0, buf.Length)
                    buf = Nothing

                    fs = New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' A negative offset from the end keeps only the last 20,480 bytes, which
                    ' follow the marker already written.
                    fs.Seek(-1 * (ShrinkLogTo * 1024), System.IO.SeekOrigin.End)
                    iFileSize = 0

                    While True
                        Dim ln As Integer
                        ln = 4096
                        buf = New Byte(ln - 1) {}
                        ln = fs.Read(buf, 0, ln)
                        ' Read returns 0 only at end of file, which ends the copy.
                        If ln = 0 Then Exit While
                        iFileSize += ln
                        fs2.Write(buf, 0, ln)
                        fs2.Flush()
                        System.Windows.Forms.Application.DoEvents()
                    End While

                    fs.Close()
                    fs = Nothing
                    fs2.Close()
                    fs2 = Nothing

                    ' The log is deleted before the move because File.Move fails if the target
                    ' already exists.
                    System.IO.File.Delete(filename)
                    System.IO.File.Move(tempfile, filename)
                Catch ex As Exception
                    ' A log held open elsewhere: the shrink waits for a later entry.
                    If fs IsNot Nothing Then fs.Close()
                    If fs2 IsNot Nothing Then fs2.Close()
                End Try
            End If
        End If

        Try
            'Now put the new log entry on the end of the file
            Dim writer As New System.IO.StreamWriter(filename, True)
            writer.WriteLine(value)
            writer.Close()
            writer = Nothing
        Catch ex As Exception

        End Try


    End Sub

    Public Shared Sub AddEntry(ByVal type As TypeEnum, ByVal text As String)
        Dim filename As String = GetFilename(type)
        ' An empty name means a Debug entry while debugging is off, so nothing is written.
        If filename.Length = 0 Then Exit Sub
        AddEntry(filename, text)
    End Sub

    Public Shared Function GetFilename(ByVal type As TypeEnum) As String
        Dim tmp As String = System.IO.Path.GetDirectoryName(Diagnostics.Process.GetCurrentProcess.MainModule.FileName)
        ' Adding the separator lets the module name be appended directly as a file name.
        If tmp.EndsWith("\") = False Then tmp &= "\"
        Dim filename As String = ""
        Select Case type
            Case TypeEnum.Debug
                If Engine.Debug = True Then filename = tmp & ModuleName & ".debug.log"
            Case TypeEnum.General
                filename = tmp & ModuleName & ".log"
        End Select

        Return filename
    End Function
End Class
