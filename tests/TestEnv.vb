Imports System.IO
Imports System.Reflection
Imports DORTAZO.Common.App
Imports DORTAZO.Database

''' <summary>
''' Starts the example application's environment once (its settings, the database stand-in),
''' answers modal boxes, and runs SQL for the tests' own rows.
''' </summary>
Public Class TestEnv
    Inherits ST2App

    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestEnv).Assembly.Location), "..", "..", "..", ".."))

    Public Shared Sub Init()
        If GetSystemInfo() Is Nothing Then Example.ExampleApp.Start(Path.Combine(Root, "002_DORTAZO", "example", "settings.xml"))
    End Sub

    ''' <summary>Waits for a print to land on the printer stand-in after the given time.</summary>
    Public Shared Function PrintedSince(ByVal since As DateTime) As Boolean
        For waited As Integer = 0 To 200
            If IO.Directory.GetFiles("/tmp/st2-pdf").Any(Function(f) IO.File.GetLastWriteTime(f) >= since) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Public Shared Function Sql(ByVal ParamArray statements() As String) As Object
        Init()
        Dim db As New ST2DBAccess
        Dim result As Object = Nothing
        db.CnOpen()
        Try
            For Each s As String In statements
                result = db.ExecuteScalar(db.CreateCommand(s))
            Next
        Finally
            db.CnClose()
        End Try
        Return result
    End Function

    ''' <summary>Answers each modal box that opens while it lives, and keeps the boxes' texts.</summary>
    Public Class ModalAnswer
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly mAnswer As DialogResult
        Private ReadOnly mPrepare As Action(Of Form)
        Private WithEvents mTimer As New Timer With {.Interval = 50}

        ' prepare, when given, fills each box before it is answered.
        Public Sub New(ByVal answer As DialogResult, Optional ByVal prepare As Action(Of Form) = Nothing)
            mAnswer = answer
            mPrepare = prepare
            mTimer.Start()
        End Sub

        Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
            For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If frm.Modal Then
                    Dim fld As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    Texts.Add(If(fld Is Nothing, AllText(frm), CStr(fld.GetValue(frm))))
                    If mPrepare IsNot Nothing Then mPrepare(frm)
                    frm.DialogResult = mAnswer
                End If
            Next
        End Sub

        ' A form's title and the texts of the text boxes on it.
        Private Shared Function AllText(ByVal ctl As Control) As String
            Return ctl.Text & String.Concat(ctl.Controls.Cast(Of Control).Select(Function(c) vbLf & AllText(c)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mTimer.Dispose()
        End Sub
    End Class

End Class
