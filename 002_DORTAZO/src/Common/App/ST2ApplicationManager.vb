' Holds application-wide settings and tracks open sub-windows. ST2SystemInfo keeps connection,
' path, login and title settings in protected fields that a subclass fills through SetSystemInfo.
' It also reads the titles from ST2ApplicationInfo.xml in the environment folder, builds a
' connection string from the stored values, and asks the database server for its current date and
' time. ST2FormManager registers each sub-window in a hashtable keyed by form type ID, where each
' key holds a list of instances told apart by an instance info string. SetForm registers a form
' before it is shown, CloseForm unregisters it, and the lookup and count methods all read that one
' table.
Imports DORTAZO.Frame
Imports DORTAZO.Database
Imports DORTAZO.Exception

Namespace Common.App
#Region " ST2SystemInfo "
    ''' <summary>
    ''' Settings live in protected fields exposed through getters. Here only SetApplicationInfo and
    ''' SetLoginId assign them, so paths and connection values stay Nothing until an overriding
    ''' SetSystemInfo fills them.
    ''' </summary>
    Public Class ST2SystemInfo
        Protected strConTNSName As String
        Protected strConUser As String
        Protected strConPass As String
        ''' <summary>
        ''' With the OLEDB default, GetConnectString produces the MSDAORA provider string unless the
        ''' type is switched to ODBC.
        ''' </summary>
        Protected eConDBType As DBType = DBType.OLEDB
        Protected strLoginId As String
        Protected strEnvironmentFilePath As String
        Protected strErrLogFilePath As String
        Protected strOutPutPath As String
        Protected strAccountsCooperationFilePath As String
        Protected strApplicationTitle As String
        Protected strMessageboxTitle As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' システム情報を取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function SetSystemInfo() As Boolean

        End Function

        ''' <summary>
        ''' XMLノードをの特定ノードの値を取得する
        ''' </summary>
        ''' <param name="RootElement"></param>
        ''' <param name="TargetTagName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetElemText(ByVal RootElement As System.Xml.XmlElement, ByVal TargetTagName As String) As String
            Dim List As System.Xml.XmlNodeList
            Dim Element As System.Xml.XmlElement
            Dim ElementStr As String

            ' GetElementsByTagName searches the whole subtree in document order, not only direct
            ' children. Only the first match's InnerText is used, and an absent tag yields an
            ' empty string rather than Nothing.
            List = RootElement.GetElementsByTagName(TargetTagName)
            ElementStr = ""
            If List.Count > 0 Then
                Element = CType(List.Item(0), System.Xml.XmlElement)
                ElementStr = Element.InnerText
            End If

            Return ElementStr
        End Function

        ''' <summary>
        ''' アプリケーション設定情報を取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SetApplicationInfo() As Boolean
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim strFileName As String

            ' With no resolver, loading does not fetch external DTDs or entities that the file
            ' refers to.
            xmlDoc.XmlResolver = Nothing
            ' The environment path must be set beforehand; if it is Nothing, concatenation treats
            ' it as empty and the path becomes just "\ST2ApplicationInfo.xml".
            strFileName = Me.GetEnvironmentFilePath & "\ST2ApplicationInfo.xml"
            Try
                ' A missing file is reported by returning False, with both titles left unchanged
                ' and no exception.
                If Not System.IO.File.Exists(strFileName) Then Return False
                xmlDoc.Load(strFileName)

                Dim RootElement As System.Xml.XmlElement = xmlDoc.DocumentElement
                Me.strApplicationTitle = GetElemText(RootElement, "ApplicationTitle")
                Me.strMessageboxTitle = GetElemText(RootElement, "MessageBoxTitle")

            Catch ex As AppException
                Throw ex
            Catch ex As DbException
                Throw ex
            Catch ex As SysException
                Throw ex
            Catch ex As System.Exception
                ST2ErrorManager.WriteLog(ex)
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
                Throw New SysException("SYS-00604")
            End Try

            Return True

        End Function

        Public Function GetConnectUser() As String
            Return Me.strConUser
        End Function

        Public Function GetConnectUserPassword() As String
            Return Me.strConPass
        End Function

        Public Function GetConnectDBType() As DBType
            Return Me.eConDBType
        End Function

        Public Function GetConnectTNSName() As String
            Return Me.strConTNSName
        End Function

        ''' <summary>
        ''' The format follows eConDBType: ODBC gives a DSN string, and any other value, including
        ''' the default OLEDB, gives an MSDAORA string. For example, TNS name ORCL, user U and
        ''' password P give "Provider=MSDAORA;Data Source=ORCL;User ID=U;Password=P".
        ''' </summary>
        Public Function GetConnectString()
            Dim RetStr As String = ""

            If Me.eConDBType = DBType.ODBC Then
                Return "DSN=" & Me.GetConnectTNSName() & ";UID=" & Me.GetConnectUser() & ";PWD=" & Me.GetConnectUserPassword()
            End If

            RetStr = "Provider=MSDAORA;Data Source=" & Me.GetConnectTNSName() & _
                ";User ID=" & Me.GetConnectUser() & _
                ";Password=" & Me.GetConnectUserPassword()

            Return RetStr
        End Function

        Public Function GetEnvironmentFilePath() As String
            Return Me.strEnvironmentFilePath
        End Function

        Public Function GetErrLogFilePath() As String
            Return Me.strErrLogFilePath
        End Function

        Public Function GetLoginId() As String
            Return Me.strLoginId
        End Function

        Public Function GetOutPutPath() As String
            Return Me.strOutPutPath
        End Function

        Public Function GetAccountsCooperationFilePath() As String
            Return Me.strAccountsCooperationFilePath
        End Function

        Public Function GetMessageBoxTitle() As String
            Return Me.strMessageboxTitle
        End Function

        Public Function GetApplicationTitle() As String
            Return Me.strApplicationTitle
        End Function

        ''' <summary>
        ''' 現在の日付を取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetNowDate() As String
            ' Uses the database server's clock, not the local one: one row from DUAL with SYSDATE
            ' formatted as an eight-digit yyyymmdd string. Any exception yields an empty string,
            ' and Finally closes the connection on every path.
            Dim dbAccess As New ST2DBAccess
            Dim dbCom As ST2Command
            Dim dr As IDataReader

            Try
                '接続オープン
                dbAccess.CnOpen()

                dbCom = dbAccess.CreateCommand("SELECT TO_CHAR(SYSDATE,'yyyymmdd') NowDate FROM DUAL ")

                dr = dbAccess.ExecuteReader(dbCom, CommandBehavior.Default)
                ' When Read finds no row, control reaches End Function and the result is Nothing.
                If (dr.Read()) Then
                    Return dr("NowDate")
                End If
            Catch ex As System.Exception
                Return ""
            Finally
                '接続クローズ
                dbAccess.CnClose()
                dr = Nothing
                dbCom = Nothing
                dbAccess = Nothing

            End Try
        End Function

        ''' <summary>
        ''' 現在の時間を取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetNowTime() As String
            Dim dbAccess As New ST2DBAccess
            Dim dbCom As ST2Command
            Dim dr As IDataReader
            Try
                '接続オープン
                dbAccess.CnOpen()

                ' The format gives the 24-hour hour, minutes and seconds, followed by
                ' SYSTIMESTAMP's fractional seconds.
                dbCom = dbAccess.CreateCommand("SELECT TO_CHAR(SYSTIMESTAMP,'hh24missff') NowTime FROM DUAL ")

                dr = dbAccess.ExecuteReader(dbCom, CommandBehavior.Default)
                If (dr.Read()) Then
                    ' The value is stored in the function's return variable instead of being
                    ' returned, so the trim below runs after Finally.
                    GetNowTime = dr("NowTime")
                End If
            Catch ex As System.Exception
                Return ""
            Finally
                '接続クローズ
                dbAccess.CnClose()
                dr = Nothing
                dbCom = Nothing
                dbAccess = Nothing

            End Try

            ' Keeps the first nine characters, hhmmss plus three fraction digits; "134502123456"
            ' becomes "134502123".
            Return GetNowTime.Substring(0, 9)
        End Function

        ''' <summary>
        ''' ログインユーザーセット
        ''' </summary>
        ''' <param name="_LoginId"></param>
        ''' <remarks></remarks>
        Public Sub SetLoginId(ByVal _LoginId As String)
            Me.strLoginId = _LoginId
        End Sub

    End Class
#End Region

#Region " ST2FormManager Class "
    ''' <summary>
    ''' The main window is held apart from the table and SetMainForm does not register it, so it
    ''' counts toward neither MAX_DISPLAY_FORM nor GetFormCount.
    ''' </summary>
    Public Class ST2FormManager

        ''' <summary>
        ''' サブウィンドウ表示数最大値
        ''' </summary>
        ''' <remarks></remarks>
        Public Const MAX_DISPLAY_FORM As Integer = 5

        Protected frmMain As ST2Form

        ''' <summary>
        ''' Maps a form type ID to an ArrayList of that type's registered instances. A key is added
        ''' only together with its first form and is removed when its last form leaves, so no key
        ''' ever holds an empty list.
        ''' </summary>
        Protected htFormArray As New Hashtable

        ''' <summary>
        ''' メインウィンドウセット
        ''' </summary>
        ''' <param name="frm"></param>
        ''' <remarks></remarks>
        Public Sub SetMainForm(ByVal frm As ST2Form, ByVal bStartShow As Boolean)
            Me.frmMain = frm
            If bStartShow Then frm.Show()
        End Sub

        ''' <summary>
        ''' ウィンドウの表示をする際に自動的に内部のフォームをセットする
        ''' </summary>
        ''' <param name="frm"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function SetForm(ByVal frm As ST2Form) As Boolean
            Dim bRet As Boolean = False

            ' Nothing means no form of this type is registered yet. The new list enters the table
            ' only after the form has been added to it, below.
            Dim ar As ArrayList = Me.GetInstanceFormArray(frm.GetFormTypeID())

            If IsNothing(ar) Then
                ar = New ArrayList
            End If

            ' An empty instance info gets the lowest positive number that no same-type form uses.
            ' With "1" and "3" registered, 1 is taken and 2 is free, so the form gets "2".
            If frm.getFormInstanceInfo() = "" Then
                'フォーム個別情報が未設定の場合あり
                Dim iCount As Integer = 1
                Do
                    '連番のフォーム情報でループし名前の衝突がなくなればセット
                    Dim boolSameNumberForm As Boolean = False
                    For Each f As ST2Form In ar
                        If f.getFormInstanceInfo.CompareTo(iCount.ToString) = 0 Then
                            boolSameNumberForm = True
                            Exit For
                        End If
                    Next
                    If Not boolSameNumberForm Then
                        frm.SetFormInstanceInfo(iCount.ToString)
                        Exit Do
                    End If
                    iCount = iCount + 1
                Loop
            Else

                '同名のフォーム個別情報のものがある場合はNG
                For Each f As ST2Form In ar
                    ' A caller-supplied instance info that matches an existing same-type form
                    ' rejects the new form, which keeps instance info unique within each type.
                    If f.getFormInstanceInfo.CompareTo(frm.getFormInstanceInfo) = 0 Then
                        Return bRet
                    End If
                Next
            End If

            '新規のフォームならOK
            ar.Add(frm)
            ' For a known type, ar is the list already stored in the table, so the Add above
            ' updated it in place and only a new type needs an entry.
            If IsNothing(Me.htFormArray.Item(frm.GetFormTypeID)) Then
                Me.htFormArray.Add(frm.GetFormTypeID, ar)
            End If

            bRet = True

            Return bRet
        End Function

        ''' <summary>
        ''' メインウィンドウ取得
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetMainForm() As ST2Form
            Return Me.frmMain
        End Function

        ''' <summary>
        ''' メインウィンドウかどうかのチェック
        ''' </summary>
        ''' <param name="frm"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsMainForm(ByVal frm As ST2Form) As Boolean
            Dim bRet As Boolean = False
            ' Compares type IDs, not references, so any form of the main form's type counts.
            ' SetMainForm must have been called first, because frmMain is dereferenced.
            If frm.GetFormTypeID() = Me.frmMain.GetFormTypeID() Then
                bRet = True
            End If
            Return bRet
        End Function

        ''' <summary>
        ''' サブウィンドウ表示
        ''' </summary>
        ''' <param name="frm"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Display(ByVal frm As ST2Form) As Boolean
            Dim bRet As Boolean = False

            ' The limit counts registered sub-windows of all types. At the limit, a message
            ' carrying the limit is shown and the form is neither registered nor shown.
            If Me.GetFormCount() >= MAX_DISPLAY_FORM Then
                ST2Message2.Show("APP150", "", MAX_DISPLAY_FORM)
            Else
                ' A duplicate instance info makes SetForm return False, and the form is never
                ' shown.
                If Not Me.SetForm(frm) Then Return bRet
                Try
                    frm.Show()
                Catch ex As System.Exception
                    'Show時にエラーの場合はHash、ArrayListから削除する
                    Me.CloseForm(frm)
                    ' After a failed Show the form is disposed, so the caller gets False and must
                    ' not reuse frm.
                    frm.Dispose()
                    Return bRet
                End Try
                bRet = True
            End If

            Return bRet
        End Function

        ''' <summary>
        ''' サブウィンドウのモーダル表示
        ''' </summary>
        ''' <param name="frm"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DisplayModal(ByVal frm As ST2Form) As DialogResult
            ' The MAX_DISPLAY_FORM limit is not checked here. A rejected form returns Nothing,
            ' which is DialogResult.None, and a ShowDialog exception also leaves None because
            ' tempRet is set only on success.
            Dim ret As DialogResult = Nothing
            Dim tempRet As DialogResult = Nothing
            If Not Me.SetForm(frm) Then Return ret
            Try
                ' ShowDialog blocks until the dialog closes. A dialog that closes normally stays
                ' registered until CloseForm is called for it.
                tempRet = frm.ShowDialog()
            Catch ex As System.Exception
                'Show時にエラーの場合はHash、ArrayListから削除する
                Me.CloseForm(frm)
                frm.Dispose()
            End Try

            ret = tempRet
            Return ret
        End Function

        ''' <summary>
        ''' インスタンス（フォーム）情報が１つのフォームの場合の既存ウィンドウ表示
        ''' </summary>
        ''' <param name="strFormTypeID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ActivateDisplay(ByVal strFormTypeID As String) As Boolean
            Dim bRet As Boolean = False
            ' Takes the instance at index 0, the earliest added among those still registered.
            Dim frm As ST2Form = Me.GetInstanceForm(strFormTypeID)
            If IsNothing(frm) Then Return bRet

            ' Setting Normal restores a minimized or maximized window before Activate brings it
            ' forward.
            frm.WindowState = FormWindowState.Normal
            frm.Activate()
            bRet = True
            Return bRet
        End Function

        ''' <summary>
        ''' インスタンス（フォーム）情報が複数あり１つに絞れる場合の既存ウィンドウ表示
        ''' </summary>
        ''' <param name="strFormTypeID"></param>
        ''' <param name="strFormInstanceInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ActivateDisplay(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String) As Boolean
            Dim bRet As Boolean = False
            Dim frm As ST2Form = Me.GetInstanceForm(strFormTypeID, strFormInstanceInfo)
            If IsNothing(frm) Then Return bRet

            frm.WindowState = FormWindowState.Normal
            frm.Activate()
            bRet = True
            Return bRet
        End Function

        ''' <summary>
        ''' フォームのクローズ
        ''' </summary>
        ''' <param name="frm"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CloseForm(ByVal frm As ST2Form) As Boolean
            Dim bRet As Boolean = False
            Dim ar As ArrayList = Me.GetInstanceFormArray(frm.GetFormTypeID)
            If IsNothing(ar) Then Return bRet

            ' A form that is not in its type's list, because it was never registered or was
            ' already closed, gives False and changes nothing.
            If ar.Contains(frm) Then
                ar.Remove(frm)
                bRet = True
                ' Removing the emptied key is what lets IsExistForm rely on the key count and
                ' GetInstanceForm read index 0 without a length check.
                If ar.Count <= 0 Then
                    Me.htFormArray.Remove(frm.GetFormTypeID)
                End If
            End If

            Return bRet
        End Function

        ''' <summary>
        ''' GetInstanceForm フォームタイプが同一のフォームリストを取得するメソッドです。
        ''' </summary>
        ''' <param name="strFormTypeID">フォームタイプコード</param>
        ''' <returns>ArrayList</returns>
        ''' <remarks></remarks>
        Public Function GetInstanceFormArray(ByVal strFormTypeID As String) As ArrayList
            ' Returns Nothing for an unknown type ID. The list returned is the one stored in the
            ' table, so changing it changes the registry.
            Return htFormArray.Item(strFormTypeID)
        End Function

        ''' <summary>
        ''' GetInstanceForm フォームタイプが同一のフォームを取得するメソッドです。
        ''' </summary>
        ''' <param name="strFormTypeID">フォームタイプコード</param>
        ''' <returns>フォーム</returns>
        ''' <remarks></remarks>
        Public Function GetInstanceForm(ByVal strFormTypeID As String) As ST2Form
            Dim frm As ST2Form = Nothing

            Dim listForms As ArrayList = GetInstanceFormArray(strFormTypeID)
            If IsNothing(listForms) Then Return frm

            ' Index 0 exists because the table never keeps an empty list.
            frm = listForms(0)
            Return frm
        End Function

        ''' <summary>
        ''' GetInstanceForm フォームタイプが同一かつフォーム個別情報が同一のフォームを取得するメソッドです。
        ''' </summary>
        ''' <param name="strFormTypeID">フォームタイプコード</param>
        ''' <param name="strFormInstanceInfo">フォーム個別情報</param>
        ''' <returns>フォーム</returns>
        ''' <remarks></remarks>
        Public Function GetInstanceForm(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String) As ST2Form
            Dim frm As ST2Form = Nothing

            Dim listForms As ArrayList = GetInstanceFormArray(strFormTypeID)
            If IsNothing(listForms) Then Return frm

            For Each form As ST2Form In listForms
                ' Every form in this list was added under this type ID, so the instance info
                ' comparison is what selects the form.
                If form.GetFormTypeID.CompareTo(strFormTypeID) = 0 And form.getFormInstanceInfo.CompareTo(strFormInstanceInfo) = 0 Then
                    frm = form
                    Exit For
                End If
            Next
            Return frm
        End Function

        ''' <summary>
        ''' フォームタイプが同一のフォーム数を取得するメソッドです。
        ''' </summary>
        ''' <param name="strFormTypeID">フォームタイプコード</param>
        ''' <returns>整数</returns>
        ''' <remarks></remarks>
        Public Function GetInstanceFormCount(ByVal strFormTypeID As String) As Integer
            Dim count As Integer = 0

            Dim listForms As ArrayList = GetInstanceFormArray(strFormTypeID)

            If IsNothing(listForms) Then Return count

            count = listForms.Count

            Return count
        End Function

        ''' <summary>
        ''' GetInstanceFormCount フォームタイプが同一かつフォーム個別情報が同一のフォーム数を取得するメソッドです。
        ''' </summary>
        ''' <param name="strFormTypeID">フォームタイプコード</param>
        ''' <param name="strFormInstanceInfo">フォーム個別情報</param>
        ''' <returns>整数</returns>
        ''' <remarks></remarks>
        Public Function GetInstanceFormCount(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String) As Integer
            Dim count As Integer = 0
            Dim form As ST2Form

            Dim listForms As ArrayList = GetInstanceFormArray(strFormTypeID)

            If IsNothing(listForms) Then Return count

            For Each form In listForms
                If form.GetFormTypeID.CompareTo(strFormTypeID) = 0 And form.getFormInstanceInfo.CompareTo(strFormInstanceInfo) = 0 Then
                    ' Sets 1 rather than incrementing; since SetForm keeps instance info unique
                    ' within a type, the result is 0 or 1.
                    count = 1
                End If
            Next

            Return count
        End Function

        ''' <summary>
        ''' フォームタイプが同一のフォームの有無を取得するメソッドです。
        ''' </summary>
        ''' <param name="strFormTypeID">フォームタイプコード</param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function IsExistInstanceForm(ByVal strFormTypeID As String) As Boolean

            Dim form As ST2Form = Me.GetInstanceForm(strFormTypeID)

            If Not IsNothing(form) Then
                IsExistInstanceForm = True
            Else
                IsExistInstanceForm = False
            End If
        End Function

        ''' <summary>
        ''' フォームタイプが同一かつフォーム個別情報が同一のフォームの有無を取得するメソッドです。
        ''' </summary>
        ''' <param name="strFormTypeID">フォームタイプコード</param>
        ''' <param name="strFormInstanceInfo">フォーム個別情報</param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function IsExistInstanceForm(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String) As Boolean

            Dim form As ST2Form = Me.GetInstanceForm(strFormTypeID, strFormInstanceInfo)

            If Not IsNothing(form) Then
                IsExistInstanceForm = True
            Else
                IsExistInstanceForm = False
            End If
        End Function

        ''' <summary>
        ''' 現時点の総フォーム数取得
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFormCount() As Integer

            Dim allFormCount As Integer = 0

            ' Adds up the list lengths of every type, so two instances of one type count as two.
            For Each listForm As ArrayList In Me.htFormArray.Values
                allFormCount += listForm.Count
            Next

            Return allFormCount
        End Function

        Public Function IsExistForm() As Boolean
            ' Because emptied keys are removed, any key means at least one registered sub-window.
            If Me.htFormArray.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class
#End Region

End Namespace
