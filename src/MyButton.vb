' Supplies Button subclasses that make the browser ask for confirmation before a postback. Each
' derived button writes an onclick script during Init. The script returns false when the user
' cancels, which stops the click from submitting.
Imports System.Web.UI.WebControls
Public Class MyButton
    Inherits Button

End Class

Public Class MyButtonDel
    Inherits MyButton

    Private Sub MyButtonDel_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.Text = "刪除"
        ' The two dialogs run in sequence. Cancelling the first returns false at once, and the
        ' second dialog's answer becomes the click's result, so the user must accept both.
        Me.Attributes.Add("onclick", "if(confirm('是否確定刪除本筆資料?')){return confirm('確定要永久刪除本筆資料?');} else {return false;}")
    End Sub
End Class

'用在 propertise 中的  Confirm但不限定文字。
Public Class MyButtonConfirm
    Inherits MyButton

    Public Property ConfirmMessage1() As String
        Get
            Return If(Me.ViewState("ConfirmMessage1") Is Nothing OrElse String.IsNullOrEmpty(Me.ViewState("ConfirmMessage1").ToString), "", Me.ViewState("ConfirmMessage1").ToString())
        End Get
        Set(ByVal value As String)
            Me.ViewState("ConfirmMessage1") = value
        End Set
    End Property

    Public Property ConfirmMessage2() As String
        Get
            Return If(Me.ViewState("ConfirmMessage2") Is Nothing OrElse String.IsNullOrEmpty(Me.ViewState("ConfirmMessage2").ToString), "", Me.ViewState("ConfirmMessage2").ToString())
        End Get
        Set(ByVal value As String)
            Me.ViewState("ConfirmMessage2") = value
        End Set
    End Property
    Private Sub MyButtonConfirm_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        
        ' The messages are read during Init, so a message assigned after Init never reaches the
        ' rendered script.
        Dim strScript1 As String = "confirm('" & ConfirmMessage1 & "')"
        ' With an empty ConfirmMessage2 the script returns true right after the first dialog, so
        ' setting only ConfirmMessage1 gives a single prompt.
        Dim strScript2 As String = If(String.IsNullOrEmpty(ConfirmMessage2), " return true ", " return confirm('" & ConfirmMessage2 & "');")
        Me.Attributes.Add("onclick", "if (" & strScript1 & ") {" & strScript2 & "} else {return false; }")
    End Sub
End Class
