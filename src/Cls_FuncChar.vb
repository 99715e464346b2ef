Public Class Cls_FuncChar

    '【機能】     文字列中の指定文字をすべて別の文字に置き換える関数
    '【引数】     (Input) strPmText          : 対象文字列
    '【引数】     (Input) strPmFindChar      : 置き換える文字
    '【引数】     (Input) strPmChangeChar    : 置き換え後の文字
    '【戻り値】   String                     : 置き換え後の文字列
    Public Function Change_CharToChar(ByVal strPmText As String, ByVal strPmFindChar As String, ByVal strPmChangeChar As String) As String
        Dim strRetText As String = ""

        On Error GoTo ErrorHandler

        strRetText = Replace(strPmText, strPmFindChar, strPmChangeChar)

        Change_CharToChar = strRetText
        Exit Function

ErrorHandler:
        Change_CharToChar = ""

    End Function

End Class
