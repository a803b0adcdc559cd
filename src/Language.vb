''' <summary>
''' Init sets the shared Current text set from the thread culture: pt-PT and pt-BR get
''' Language_Portuguese, and any other culture gets English. SetArgs replaces %1, %2 and so on with
''' args in order.
''' </summary>
Public Class Language
    Public Shared Current As LanguageBase

    Public Shared Sub Init()
        Select Case System.Threading.Thread.CurrentThread.CurrentCulture.Name.ToUpper
            Case "PT-PT" : Current = New Language_Portuguese
            Case "PT-BR" : Current = New Language_Portuguese
            Case "EN-US" : Current = New Language_English
            Case Else : Current = New Language_English
        End Select
    End Sub

    Public Shared Function SetArgs(ByVal text As String, ByVal ParamArray args() As String) As String
        Dim retorno As String = text
        For I As Integer = 0 To args.Length - 1
            retorno = retorno.Replace("%" & CStr(I + 1), args(I))
        Next
        Return retorno
    End Function
End Class
