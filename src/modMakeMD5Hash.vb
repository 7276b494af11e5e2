Imports System
Imports System.Text
Imports System.Security.Cryptography

Module modMakeMD5Hash
    Public Function gfstrMakeMD5Hash(ByVal pstrAppName As String, ByVal pstrCopyright As String, ByVal pstrCompany As String) As String
        Dim bytSrc As Byte() ' 変換するバイナリ
        Dim bytDst As Byte() ' 変換後のバイナリ
        Dim strSrc As String ' 変換元の文字列
        Dim strDst As String ' 変換後の文字列

        ' アルゴリズム用オブジェクト作成
        Dim md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()

        ' 変換元の文字列
        strSrc = pstrAppName & pstrCopyright & pstrCompany
        ' 文字列からバイナリへ変換
        bytSrc = System.Text.Encoding.ASCII.GetBytes(strSrc)
        ' ハッシュ関数に従って変換
        bytDst = md5.ComputeHash(bytSrc)
        ' バイナリから文字列へ変換

        Dim sb = New System.Text.StringBuilder
        For Each b As Byte In bytDst
            ' "x2" gives two hex digits per byte, 32 characters in all.
            sb.Append(b.ToString("x2"))
        Next b

        gfstrMakeMD5Hash = sb.ToString
    End Function
End Module
