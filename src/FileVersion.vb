' Reads a file's four-part version number (major, minor, build, revision), then formats it or
' compares it with another. The two-argument constructor picks where the number comes from. When
' the shell flag is set and the extension is .SBX, .RUN or .LIT, it decodes the first bytes of the
' file. Otherwise it parses the text that FileVersionInfo reports. FromString builds the same
' object from a dotted string without opening any file. HasVersion controls the rest: when it is
' False, ToString and ToRealString return an empty string and CompareTo returns Unknown.
Imports System.IO

Public Class FileVersion
    Private _filename As String = ""
    ''' <summary>
    ''' Set by the constructor and set True again when the byte header matches; it switches on
    ''' BuildLetter and the short format in ToRealString.
    ''' </summary>
    Private _isAShell As Boolean = False

    ''' <summary>
    ''' Becomes True only after a parse succeeds; ToString, ToRealString and CompareTo all test it
    ''' first.
    ''' </summary>
    Private _hasVersion As Boolean = False
    Private _minorVersion As Integer = 0
    Private _majorVersion As Integer = 0
    Private _buildVersion As Integer = 0
    Private _revisionVersion As Integer = 0

    Public ReadOnly Property Filename() As String
        Get
            Return _filename
        End Get
    End Property

    Public ReadOnly Property IsAShell() As Boolean
        Get
            Return _isAShell
        End Get
    End Property

    Public ReadOnly Property HasVersion() As Boolean
        Get
            Return _hasVersion
        End Get
    End Property

    Public ReadOnly Property MinorVersion() As Integer
        Get
            Return _minorVersion
        End Get
    End Property

    Public ReadOnly Property MajorVersion() As Integer
        Get
            Return _majorVersion
        End Get
    End Property

    Public ReadOnly Property RevisionVersion() As Integer
        Get
            Return _revisionVersion
        End Get
    End Property

    Public ReadOnly Property BuildVersion() As Integer
        Get
            Return _buildVersion
        End Get
    End Property

    Public ReadOnly Property BuildLetter() As String
        Get
            ' Maps build 1 to "A", 2 to "B" and so on by offsetting from the character code of
            ' "A"; a build of 0 or a non-shell file gives an empty string.
            If _buildVersion > 0 And IsAShell Then
                Return Chr(Asc("A") + _buildVersion - 1)
            Else
                Return ""
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        If HasVersion Then
            Return MajorVersion & "." & MinorVersion & "." & BuildVersion & "." & RevisionVersion
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Shell files with the byte-read extensions get major.minor, then the build letter, then the
    ''' revision in brackets: major 5, minor 2, build 1, revision 564 gives "5.2A(564)". Every other
    ''' case gives the same dotted form as ToString.
    ''' </summary>
    Public Function ToRealString() As String
        If HasVersion Then
            If IsAShell Then
                Select Case Path.GetExtension(Filename).ToUpper
                    Case ".SBX", ".RUN", ".LIT"
                        Return MajorVersion & "." & MinorVersion & BuildLetter & "(" & RevisionVersion & ")"
                    Case Else
                        Return MajorVersion & "." & MinorVersion & "." & BuildVersion & "." & RevisionVersion
                End Select
            Else
                Return MajorVersion & "." & MinorVersion & "." & BuildVersion & "." & RevisionVersion
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The version string needs exactly four dot-separated parts; any other count gives HasVersion
    ''' False. A non-numeric part makes CInt throw out of this method.
    ''' </summary>
    Public Shared Function FromString(ByVal filename As String, ByVal version As String, ByVal ashell As Boolean) As FileVersion
        ' Only the name and the shell flag are stored and no file is read; the name matters later
        ' only to the extension check in ToRealString.
        Dim fv As New FileVersion(ashell)
        fv._filename = filename
        ' "1.2.3" splits into three parts, so the object comes back with HasVersion False and all
        ' numbers 0.
        Dim tmp() As String = version.Split(".")
        If tmp.Length = 4 Then
            With fv
                ._hasVersion = True
                ._majorVersion = CInt(tmp(0))
                ._minorVersion = CInt(tmp(1))
                ._buildVersion = CInt(tmp(2))
                ._revisionVersion = CInt(tmp(3))
            End With
        End If
        Return fv
    End Function

    ''' <summary>
    ''' Describes this object relative to the argument: Newer means this version is the higher one.
    ''' </summary>
    Public Enum CompareToResult
        Unknown = 0
        Older = 1
        Equal = 2
        Newer = 3
    End Enum

    Public Function CompareTo(ByVal version As FileVersion) As CompareToResult
        Dim retorno As CompareToResult = CompareToResult.Unknown
        If HasVersion And version.HasVersion Then
            If MajorVersion > version.MajorVersion Then
                retorno = CompareToResult.Newer
            ElseIf MajorVersion < version.MajorVersion Then
                retorno = CompareToResult.Older
            Else
                If MinorVersion > version.MinorVersion Then
                    retorno = CompareToResult.Newer
                ElseIf MinorVersion < version.MinorVersion Then
                    retorno = CompareToResult.Older
                Else
                    If BuildVersion > version.BuildVersion Then
                        retorno = CompareToResult.Newer
                    ElseIf BuildVersion < version.BuildVersion Then
                        retorno = CompareToResult.Older
                    Else
                        If RevisionVersion > version.RevisionVersion Then
                            retorno = CompareToResult.Newer
                        ElseIf RevisionVersion < version.RevisionVersion Then
                            retorno = CompareToResult.Older
                        Else
                            retorno = CompareToResult.Equal
                        End If
                    End If
                End If
            End If
        End If
        Return retorno
    End Function

    ''' <summary>
    ''' Leaves every version field at its default, so HasVersion stays False until a check or
    ''' FromString fills it.
    ''' </summary>
    Public Sub New(ByVal ashell As Boolean)
        _isAShell = ashell
    End Sub

    Private Sub CheckAShellVersion(ByVal filename As String)
        Try
            ' Six bytes: two header bytes and four version bytes, decoded below; the array only
            ' sets the length to read and is then replaced.
            Dim data(5) As Byte
            Dim bin As String
            Dim hex As String

            ' Reset so that numbers from an earlier call do not carry over into this one.
            _minorVersion = 0
            _majorVersion = 0
            _buildVersion = 0
            _revisionVersion = 0

            Dim fstream As FileStream = New FileStream(filename, FileMode.Open, FileAccess.Read)
            Dim reader As BinaryReader = New BinaryReader(fstream, System.Text.Encoding.Default)
            ' A file shorter than six bytes yields fewer bytes; the Substring calls below then run
            ' past the bit string and throw, which ends in HasVersion False, though fields
            ' assigned before the throw keep their values.
            data = reader.ReadBytes(data.Length)
            reader = Nothing
            fstream.Close()
            fstream = Nothing

            bin = ""
            ' Each byte becomes eight characters, highest bit first, so the string keeps the bytes
            ' in file order: six bytes give 48 characters, and byte n starts at offset 8·n.
            For Each i As Byte In data
                bin = bin & Convert.ToString(i, 2).PadLeft(8, "0")
            Next

            ' Reads the first two bytes as one 16-bit number with the first byte high, written in
            ' uppercase hex without leading zeros. The test below therefore needs byte 0 to be FE
            ' or FF and byte 1 to be FF.
            hex = BinaryToNumber(bin.Substring(0, 16)).ToString("X")

            If hex = "FEFF" Or hex = "FFFF" Then
                ' Byte 2 is the minor number, byte 3 the major, and the high nibble of byte 5 the
                ' build. The revision is 12 bits: byte 5's low nibble on top, byte 4 below.
                ' Example: bytes 02 05 34 12 after the header give minor 2, major 5, build 1 and
                ' revision 0x234 = 564.
                _minorVersion = BinaryToNumber(bin.Substring(16, 8))
                _majorVersion = BinaryToNumber(bin.Substring(24, 8))
                _buildVersion = BinaryToNumber(bin.Substring(40, 4))
                _revisionVersion = BinaryToNumber(bin.Substring(44, 4) & bin.Substring(32, 8))
                _hasVersion = True
                _isAShell = True
            Else
                _hasVersion = False
            End If
        Catch ex As Exception
            _hasVersion = False
        End Try
    End Sub

    Public Sub CheckFileVersion(ByVal filename As String)
        Try
            Dim fversion As FileVersionInfo
            Dim v() As String
            Dim tmp As String

            ' Reset so that numbers from an earlier call do not carry over into this one.
            _minorVersion = 0
            _majorVersion = 0
            _buildVersion = 0
            _revisionVersion = 0

            ' GetVersionInfo throws for a missing file, and the Catch turns that into HasVersion
            ' False.
            fversion = FileVersionInfo.GetVersionInfo(filename)

            tmp = fversion.FileVersion
            fversion = Nothing

            tmp = tmp.Replace(" ", "")
            tmp = tmp.Replace(",", ".")
            tmp = System.Text.RegularExpressions.Regex.Match(tmp, "^[0-9.]*").Value
            v = tmp.Split(".")

            ' Set before the parts are converted, so a failing CInt depends on the Catch to clear
            ' it again.
            _hasVersion = True

            If v.Length = 0 Then _hasVersion = False

            If v.Length >= 1 Then _majorVersion = CInt(v(0))
            If v.Length >= 2 Then _minorVersion = CInt(v(1))
            If v.Length >= 3 Then _buildVersion = CInt(v(2))
            If v.Length >= 4 Then _revisionVersion = CInt(v(3))

        Catch ex As Exception
            ' A null FileVersion, or a part left empty once the text after the leading digits and
            ' dots (such as " (build 5)") is cut, lands here. Parts parsed before it keep their values.
            _hasVersion = False
        End Try
    End Sub

    Public Sub New(ByVal filename As String, ByVal ashell As Boolean)
        ' Runs first so that _isAShell is set before the reader is chosen; ToUpper makes the
        ' extension test case-insensitive.
        MyClass.New(ashell)
        _filename = filename
        If _isAShell Then
            Select Case Path.GetExtension(filename).ToUpper
                Case ".SBX", ".RUN", ".LIT"
                    CheckAShellVersion(filename)
                Case Else
                    CheckFileVersion(filename)
            End Select
        Else
            CheckFileVersion(filename)
        End If
    End Sub

    ''' <summary>
    ''' Reads the string as base 2, with the last character as the lowest bit; any character other
    ''' than "1" counts as 0, and an empty string gives 0. For example, "1010" gives 10.
    ''' </summary>
    Private Function BinaryToNumber(ByVal BinStr As String) As Integer
        Dim ReturnNum, PowerOfTwo As Integer
        PowerOfTwo = 1
        ReturnNum = 0
        For I As Integer = (BinStr.Length - 1) To 0 Step -1
            If BinStr(I) = "1" Then
                ReturnNum = ReturnNum + PowerOfTwo
            End If
            PowerOfTwo = PowerOfTwo * 2
        Next
        Return ReturnNum
    End Function

    ''' <summary>
    ''' Takes the character code of the first character and stores its bits lowest first, then
    ''' reverses them while joining and pads to eight: "A" (code 65) gives "01000001". PadLeft never
    ''' shortens, so codes above 255 give more than eight characters.
    ''' </summary>
    Private Function CharToBinary(ByVal CharStr As String) As String
        Dim intChar As Integer
        Dim TmpResult As String = ""
        Dim BinaryData() As String
        Dim Counter As Integer
        'Converts a character into its decimal representation
        intChar = Asc(CharStr)
        Counter = 0
        'Each character will be converted into an array containing
        'its binary representation. The array is in reverse order
        ReDim BinaryData(Counter)
        Do While intChar <> 0
            ReDim Preserve BinaryData(Counter)
            BinaryData(Counter) = intChar Mod 2
            intChar = intChar \ 2
            Counter = Counter + 1
        Loop
        'The binary representation of the character is filled from the low
        'bit to the high bit.
        If UBound(BinaryData) >= 0 Then
            For Counter = 0 To UBound(BinaryData)
                TmpResult = BinaryData(Counter) & TmpResult
            Next
            'So that its binary representation will take up 8 bits,
            'we fill the representation with leading zeros
            TmpResult = TmpResult.PadLeft(8, "0")
        End If
        Return TmpResult
    End Function
End Class
