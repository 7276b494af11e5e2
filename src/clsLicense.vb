Imports System.IO
Imports CalbeTo.modMakeMD5Hash

Public Class clsLicense

    Private mobjTbl As DataTable 　'XMLデータを受け入れるDataTable
    ''' <summary>
    ''' Becomes True only when the file holds exactly one row and its RegKey equals the key computed
    ''' from that row; a missing file, a wrong row count or a mismatch leaves it False.
    ''' </summary>
    Private m_blnValid As Boolean = False

    ''' <summary>
    ''' These three fields are filled from the single license row, so they stay Nothing when the
    ''' file is missing or does not hold exactly one row.
    ''' </summary>
    Private m_strCompany As String
    Private m_strCopyRight As String
    Private m_strComment As String

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        Dim strXmlPath As String = mfstrXMLPath()

        If System.IO.File.Exists(strXmlPath) Then
            Try
                Dim ds As DataSet = New DataSet

                ' The columns are declared before ReadXml so that the lookups below find all four
                ' columns even when the file leaves one out.
                mobjTbl = ds.Tables.Add()
                mobjTbl.Columns.Add("CopyRight")
                mobjTbl.Columns.Add("Company")
                mobjTbl.Columns.Add("Comment")
                mobjTbl.Columns.Add("RegKey")

                ds.ReadXml(strXmlPath)
                ' Zero rows and several rows both count as invalid, and the constructor returns
                ' before reading any field.
                If mobjTbl.Rows.Count <> 1 Then
                    m_blnValid = False
                    Exit Sub
                End If
                m_strCompany = mobjTbl.Rows(0)("Company").ToString
                m_strCopyRight = mobjTbl.Rows(0)("CopyRight").ToString
                m_strComment = mobjTbl.Rows(0)("Comment").ToString

                Dim strKey As String = gfstrMakeMD5Hash("CalbeTo", m_strCopyRight, m_strCompany)
                m_blnValid = strKey = mobjTbl.Rows(0)("RegKey").ToString
            Catch ex As Exception
                ' Any read or parse error ends here: the user sees the exception text and the
                ' application is asked to exit.
                Dim strMsg As String = ""
                strMsg &= "『ライセンスファイル』の読み込みに失敗しました。" & System.Environment.NewLine
                strMsg &= "処理を中断します。" & System.Environment.NewLine & System.Environment.NewLine
                strMsg &= ex.Message
                MessageBox.Show(strMsg, _
                           "エラー", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Error)
                Application.Exit()
            End Try
        Else
            m_blnValid = False
        End If
    End Sub

    ''' <summary>
    ''' ライセンスの有効性を返します。
    ''' </summary>
    Public ReadOnly Property LicenseIsValid() As Boolean
        Get
            Return m_blnValid
        End Get
    End Property

    Public ReadOnly Property Company() As String
        Get
            Return m_strCompany
        End Get
    End Property
    Public ReadOnly Property CopyRight() As String
        Get
            Return m_strCopyRight
        End Get
    End Property
    Public ReadOnly Property Comment() As String
        Get
            Return m_strComment
        End Get
    End Property

    Private Function mfstrXMLPath() As String
        ' Appending without a separator when StartupPath already ends in a backslash, such as a
        ' drive root, avoids a doubled backslash in the path.
        If Application.StartupPath.EndsWith("\") Then
            Return Application.StartupPath & "License.xml"
        Else
            Return Application.StartupPath & "\License.xml"
        End If
    End Function

End Class
