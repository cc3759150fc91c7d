' Provides a check box whose SQL code switches between two configured values, plus a helper that
' splits one SQL condition into field, operator, value and joining keyword. ST2DlgCheck returns
' CheckValue or UnCheckValue from GetSQLCode according to Checked, and calls EditSQLCode on each
' change. Its CheckCurrentSQLCode property hands SQLCode to ST2HashToSQLCode, which parses and
' validates it. Setting a part on ST2HashToSQLCode rebuilds the condition text and assigns it back
' to SQLSource, which parses it again so text and parts stay in step. ST2HashToSQLCodeConverter
' lets a property grid expand that object into its properties.
Namespace Common.Controls.Additional

    <System.Drawing.ToolboxBitmapAttribute(GetType(CheckBox)), _
    System.ComponentModel.DefaultPropertyAttribute("CheckValue")> Partial Public Class ST2DlgCheck
        Inherits Common.Controls.Base.ST2CheckBox

        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。

        End Sub

        ''' <summary>
        ''' One instance is reused by every read of CheckCurrentSQLCode, so each read overwrites the
        ''' parts parsed by the previous one.
        ''' </summary>
        Private mCheckCurrentSQLCode As New ST2HashToSQLCode

        <System.ComponentModel.TypeConverter(GetType(ST2HashToSQLCodeConverter))> _
        Public ReadOnly Property CheckCurrentSQLCode() As ST2HashToSQLCode
            Get
                ' An empty SQLCode yields Nothing. Otherwise the code is parsed and CheckValues
                ' throws if a part is missing, so merely reading this property can raise an
                ' exception.
                If SQLCode = "" Then
                    Return Nothing
                Else
                    mCheckCurrentSQLCode.SQLSource = SQLCode
                    mCheckCurrentSQLCode.CheckValues()
                    Return mCheckCurrentSQLCode
                End If
            End Get
        End Property

        Private mCheckValue As String
        <System.ComponentModel.CategoryAttribute("Additonal"), _
        System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
        System.ComponentModel.Description("SQL実行時に使用する値を設定")> _
        Public Property CheckValue() As String
            Get
                Return mCheckValue
            End Get
            Set(ByVal Value As String)
                mCheckValue = Value
            End Set
        End Property

        Private mUnCheckValue As String
        <System.ComponentModel.CategoryAttribute("Additonal"), _
        System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
        System.ComponentModel.Description("SQL実行時に使用する値を設定")> _
        Public Property UnCheckValue() As String
            Get
                Return mUnCheckValue
            End Get
            Set(ByVal Value As String)
                mUnCheckValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Checked gives CheckValue and unchecked gives UnCheckValue; either can be Nothing if it
        ''' was never set.
        ''' </summary>
        Protected Overrides Function GetSQLCode() As String
            If Checked Then
                Return CheckValue
            Else
                Return UnCheckValue
            End If
        End Function

        Private Sub ST2DlgCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CheckedChanged
            EditSQLCode()
        End Sub
    End Class

    Public Class ST2AdditonalBase
    End Class

    <System.ComponentModel.CategoryAttribute("SQLCODEに使用するﾃﾞｰﾀ一覧")> _
    Public Class ST2HashToSQLCode

        ''' <summary>
        ''' The full condition text. The other fields are parsed from it, or written back into it
        ''' through ResetSQLSource.
        ''' </summary>
        Dim mSQLSource As String

        Dim mValue As String

        Dim mFieldName As String

        Dim mOperand As String

        Dim mJoint As String

        Dim mOperandType As Frame.Logics.FindOperandType
        Dim mJointType As Frame.Logics.JointType

        ''' <summary>
        ''' Keyword lists that SetOperandValue and SetJointValue search in their own order.
        ''' </summary>
        Dim mFindOperandValue As New Frame.Logics.FindOperandValue
        Dim mJointValue As New Frame.Logics.JointValues
        ''' <summary>
        ''' True when the joining keyword came before the condition, as in "AND A = 1", so that
        ''' ResetSQLSource puts it back in front.
        ''' </summary>
        Dim mIsLeftJoin As Boolean

        <System.ComponentModel.RefreshPropertiesAttribute _
    (System.ComponentModel.RefreshProperties.All)> _
        Public Property SQLSource() As String
            Get
                Return mSQLSource
            End Get
            Set(ByVal Value As String)
                ' Nothing or whitespace-only text is ignored and the previous condition is kept.
                ' Any other text is parsed and then validated, so an incomplete condition throws
                ' here.
                Select Case True
                    Case Value Is Nothing, Value.Trim = ""
                    Case Else
                        mSQLSource = Value
                        SetSQLCodeToItems()
                        CheckValues()
                End Select
            End Set
        End Property
        Public Overridable Function CheckValues() As Boolean
            ' Rules: the joint may be empty only when JointType is tNone; the field and operator
            ' are always required; the value may be empty only for the two null-test types.
            If Joint = "" Then
                If JointType <> Frame.Logics.JointType.tNone Then Throw New System.Exception("結合条件を設定してください")
            End If
            If FieldName = "" Then Throw New System.Exception("項目名を設定してください")
            If Operand = "" Then Throw New System.Exception("式を設定してください")
            If Data = "" Then
                If (OperandType <> Frame.Logics.FindOperandType.IsNull) And _
            (OperandType <> Frame.Logics.FindOperandType.NotIsNull) Then Throw New System.Exception("値を設定してください")
            End If
            Return True
        End Function
        Public Function GetSQLSource() As String
            ' Always puts the joint last, whatever order the source had; "AND A = 1" comes out as
            ' "A = 1 AND".
            Return FieldName & " " & Operand & " " & Data & " " & Joint
        End Function
        Private Sub ResetSQLSource()
            Dim strSQLSource As String

            If mIsLeftJoin Then
                strSQLSource = Joint & " " & FieldName & " " & Operand & " " & Data
            Else
                strSQLSource = FieldName & " " & Operand & " " & Data & " " & Joint
            End If

            ' Assigning through the property rather than the field makes the rebuilt text be
            ' parsed and validated again, so every part is re-derived after any part setter runs.
            SQLSource = strSQLSource

        End Sub

        Private Sub SetSQLCodeToItems()
            ' The joint is found first and the operator next, so that SetValue can strip both
            ' before it takes the value.
            If mSQLSource.Trim = "" Then Exit Sub
            Dim _Source As String
            ' Parsing works on upper case, so fields and quoted values come out upper-cased; "a =
            ' 'x'" gives field "A" and value "'X'".
            _Source = mSQLSource.ToUpper

            ' Only SetSpace takes the text ByRef, so only its replacements reach later steps. The
            ' other steps work on their own copies, and SetValue removes the joint and operator
            ' itself.
            SetSpace(_Source)
            SetJointValue(_Source)
            SetOperandValue(_Source)
            SetFieldName(_Source)
            SetValue(_Source)
        End Sub
        Private Sub SetSpace(ByRef s As String)
            ' Tabs, CRLF line breaks and parentheses become spaces so that later steps can split
            ' on spaces; "(A = 1)" becomes " A = 1 ".
            s = s.Replace(vbTab, " ")
            s = s.Replace(vbCrLf, " ")
            s = s.Replace("(", " ")
            s = s.Replace(")", " ")
        End Sub
        Private Sub SetFieldName(ByVal s As String)
            Dim sTrimmed As String = s.Trim
            Dim _i As Integer
            ' The field is the text before the first space of the trimmed text; "A = 1 AND" gives
            ' "A".
            _i = sTrimmed.IndexOf(" ")
            mFieldName = Trim(sTrimmed.Substring(0, _i))
        End Sub
        ''' <summary>
        ''' Example: "A = 1 AND" loses its last "AND", then "=" becomes a space, leaving "A   1".
        ''' The text after the first space, trimmed, is "1".
        ''' </summary>
        Private Sub SetValue(ByVal s As String)
            s = System.Text.RegularExpressions.Regex.Replace(s.Trim, "^" & mJoint & "\s|\s" & mJoint & "$", " ")
            s = s.Trim.Replace(mOperand, " ")

            Dim _i As Integer
            _i = s.IndexOf(" ")
            mValue = Trim(s.Substring(_i))
            Dim _strTempMValue As String
            _strTempMValue = mValue.Replace("'", "")

            ' The LIKE direction depends on where the wildcard sits once quotes are gone: "'%ABC'"
            ' starts with % and becomes RightLike, while "'ABC%'" becomes LeftLike.
            If mOperand = "LIKE" Then
                If _strTempMValue.IndexOf("%") = 0 Then
                    mOperandType = Frame.Logics.FindOperandType.RightLike
                Else
                    mOperandType = Frame.Logics.FindOperandType.LeftLike
                End If
            End If
        End Sub
        Private Sub SetJointValue(ByVal s As String)
            Dim _i As Integer
            ' Takes the first entry of the JointValues list that stands as a whole word at the start
            ' or the end of the trimmed text. mIsLeftJoin is set when that entry starts it.
            ' Finding none gives an empty joint and tNone.
            For _i = 0 To mJointValue.Value.Length - 1
                If System.Text.RegularExpressions.Regex.IsMatch(s.Trim, "^" & mJointValue.Value(_i) & "\s|\s" & mJointValue.Value(_i) & "$") Then
                    mJoint = mJointValue.Value(_i).ToUpper

                    If s.Trim.StartsWith(mJointValue.Value(_i) & " ") Then
                        mIsLeftJoin = True
                    Else
                        mIsLeftJoin = False
                    End If

                    ' List entries other than AND and OR keep their text in mJoint but map to
                    ' tNone.
                    Select Case mJoint
                        Case "AND"
                            mJointType = Frame.Logics.JointType.tAnd
                        Case "OR"
                            mJointType = Frame.Logics.JointType.tOr
                        Case Else
                            mJointType = Frame.Logics.JointType.tNone
                    End Select

                    ' This removal changes only the local copy of the text.
                    s = s.Replace(mJoint, "")
                    Exit For
                Else
                    mJointType = Frame.Logics.JointType.tNone
                    mJoint = ""
                    mIsLeftJoin = False
                End If
            Next
        End Sub
        Private Function IsNOTISNULLOperand(ByVal s As String) As Boolean
            Dim _b As Boolean = False
            ' Looks for " IS ", " NULL" and "NOT" anywhere in the text, in any order; "A IS NOT
            ' NULL" gives True and "A IS NULL" gives False.
            If s.IndexOf(" IS ") >= 0 Then
                If s.IndexOf(" NULL") >= 0 Then
                    If s.IndexOf("NOT") >= 0 Then
                        _b = True
                    End If
                End If
            End If
            Return _b
        End Function
        Private Sub SetOperandValue(ByVal s As String)
            If s.Length <= 0 Then Exit Sub
            Dim _i As Integer
            For _i = 0 To mFindOperandValue.Value.Length - 1
                ' This test does not depend on _i and runs on every pass, so an IS NOT NULL
                ' condition wins over every list entry.
                If IsNOTISNULLOperand(s) Then
                    mOperandType = Frame.Logics.FindOperandType.NotIsNull
                    mOperand = "IS NOT NULL"
                    s = s.Replace("IS", " ")
                    s = s.Replace("NULL", " ")
                    s = s.Replace("NOT", " ")

                    Exit For
                End If

                ' The first list entry found anywhere in the text wins, so the list's order
                ' decides between overlapping operators such as ">=" and ">". LIKE is set to
                ' LeftLike here, and SetValue later refines it from the wildcard.
                If s.IndexOf(mFindOperandValue.Value(_i)) >= 0 Then
                    mOperand = mFindOperandValue.Value(_i).ToUpper
                    Select Case Operand
                        Case "NOT IS NULL"
                            mOperandType = Frame.Logics.FindOperandType.NotIsNull
                        Case "IS NULL"
                            mOperandType = Frame.Logics.FindOperandType.IsNull
                        Case "LIKE"
                            mOperandType = Frame.Logics.FindOperandType.LeftLike
                        Case ">="
                            mOperandType = Frame.Logics.FindOperandType.RightEquals
                        Case "<="
                            mOperandType = Frame.Logics.FindOperandType.LeftEqual
                        Case "<>"
                            mOperandType = Frame.Logics.FindOperandType.NotEquals
                        Case ">"
                            mOperandType = Frame.Logics.FindOperandType.RightThan
                        Case "<"
                            mOperandType = Frame.Logics.FindOperandType.LeftThan
                        Case "="
                            mOperandType = Frame.Logics.FindOperandType.Equals
                    End Select

                    s = s.Replace(mOperand, " ")
                    Exit For
                End If
            Next
        End Sub

        Public Property FieldName() As String
            Get
                Return mFieldName
            End Get
            Set(ByVal Value As String)
                ' After the check, the whole condition is rebuilt and re-parsed, so a name
                ' containing spaces would be cut at its first space.
                If Value = "" Then Throw New System.Exception("項目名を設定してください")
                mFieldName = Value

                ResetSQLSource()
            End Set
        End Property
        Public Property Data() As String
            Get
                Return mValue
            End Get
            Set(ByVal Value As String)
                ' An empty value is accepted only while OperandType is a null test, so set
                ' OperandType before clearing Data.
                If Value = "" Then
                    If (OperandType <> Frame.Logics.FindOperandType.IsNull) And _
            (OperandType <> Frame.Logics.FindOperandType.NotIsNull) Then Throw New System.Exception("値を設定してください")
                End If
                mValue = Value

                ResetSQLSource()
            End Set
        End Property
        <System.ComponentModel.BrowsableAttribute(False)> _
        Public Function GetDataValue() As String
            ' Strips every single quote, so "'ABC%'" gives "ABC%".
            Return mValue.Replace("'", "")
        End Function

        <System.ComponentModel.BrowsableAttribute(False)> _
        Public Property Joint() As String
            Get
                Return mJoint
            End Get
            Set(ByVal Value As String)
                ' Unlike the other setters, this one neither rebuilds SQLSource nor changes
                ' JointType.
                If Value = "" Then
                    If JointType <> Frame.Logics.JointType.tNone Then Throw New System.Exception("結合条件を設定してください")
                End If
                mJoint = Value
            End Set
        End Property
        <System.ComponentModel.RefreshPropertiesAttribute _
    (System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property JointType() As Frame.Logics.JointType
            Get
                Return mJointType
            End Get
            Set(ByVal Value As Frame.Logics.JointType)
                mJointType = Value

                ' tNone sets a single space, not an empty string.
                Select Case mJointType
                    Case Frame.Logics.JointType.tAnd
                        mJoint = "AND"
                    Case Frame.Logics.JointType.tOr
                        mJoint = "OR"
                    Case Frame.Logics.JointType.tNone
                        mJoint = " "
                End Select

                ResetSQLSource()
            End Set
        End Property

        <System.ComponentModel.BrowsableAttribute(False)> _
        Public Property Operand() As String
            Get
                Return mOperand
            End Get
            Set(ByVal Value As String)
                If Value = "" Then Throw New System.Exception("式を設定してください")
                mOperand = Value
            End Set
        End Property
        <System.ComponentModel.RefreshPropertiesAttribute _
    (System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property OperandType() As Frame.Logics.FindOperandType
            Get
                Return mOperandType
            End Get
            Set(ByVal Value As Frame.Logics.FindOperandType)
                mOperandType = Value

                ' Changing the type also rewrites the value. Null tests clear it, and the LIKE
                ' types strip % and quotes before rewrapping, so "'%AB'" becomes "'AB%'" for
                ' LeftLike and stays "'%AB'" for RightLike. Comparison types leave the value
                ' unchanged.
                Select Case mOperandType
                    Case Frame.Logics.FindOperandType.NotIsNull
                        mOperand = "IS NOT NULL"
                        mValue = ""
                    Case Frame.Logics.FindOperandType.IsNull
                        mOperand = "IS NULL"
                        mValue = ""
                    Case Frame.Logics.FindOperandType.LeftLike
                        mOperand = "LIKE"

                        mValue = mValue.Replace("%", "")
                        mValue = mValue.Replace("'", "")
                        mValue = "'" & mValue & "%'"
                    Case Frame.Logics.FindOperandType.RightLike
                        mOperand = "LIKE"

                        mValue = mValue.Replace("%", "")
                        mValue = mValue.Replace("'", "")
                        mValue = "'%" & mValue & "'"
                    Case Frame.Logics.FindOperandType.RightEquals
                        mOperand = ">="
                    Case Frame.Logics.FindOperandType.LeftEqual
                        mOperand = "<="
                    Case Frame.Logics.FindOperandType.NotEquals
                        mOperand = "<>"
                    Case Frame.Logics.FindOperandType.RightThan
                        mOperand = ">"
                    Case Frame.Logics.FindOperandType.LeftThan
                        mOperand = "<"
                    Case Frame.Logics.FindOperandType.Equals
                        mOperand = "="
                End Select


                ResetSQLSource()
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Marks the value as expandable in a property grid. The listed sub-properties are always those
    ''' of ST2HashToSQLCode, whatever value is passed in.
    ''' </summary>
    Public Class ST2HashToSQLCodeConverter
        Inherits System.ComponentModel.TypeConverter

        Public Overrides Function GetPropertiesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
            Return System.ComponentModel.TypeDescriptor.GetProperties(GetType(ST2HashToSQLCode))
        End Function

    End Class
End Namespace
