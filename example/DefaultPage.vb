Imports System.Collections.Generic
Imports System.Web.UI

''' <summary>
''' The page class of Default.aspx: fills the drop-down with a value it lacks, and on the
''' confirm button's click lists each data control's ID and value in the repeater.
''' </summary>
Public Class DefaultPage
    Inherits Page

    Protected WithEvents ddlCity As MyDropDownList
    Protected WithEvents btnSave As MyButtonConfirm
    Protected WithEvents rptValues As MyRepeater

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not IsPostBack Then ddlCity.SelectedValue = "Kaohsiung"
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim lines As New List(Of String)
        For Each ctl As Control In Form.Controls
            If TypeOf ctl Is IMyControls Then lines.Add(ctl.ID & "=" & CType(ctl, IMyControls).GetValue())
        Next
        rptValues.DataSource = lines
        rptValues.DataBind()
    End Sub
End Class
