' Provides a DropDownList with the same ViewState-backed database-mapping properties as the
' checkbox control, rendered as attributes at PreRender. Its SelectedValue setter adds a missing
' value as a new item before selecting it. As a result, assigning a value that is not in the list
' never fails for lack of a matching item. GetValue returns the selected value to IMyControls
' callers.
Imports System.Web.UI.WebControls
Public Class MyDropDownList
    Inherits DropDownList
    Implements IMyControls

    Private Sub MyDropDownList_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Me.Attributes.Add("DBFieldName", DBFieldName)
        Me.Attributes.Add("MyName", MyName)
        Me.Attributes.Add("DBTableName", DBTableName)
    End Sub

#Region "自定屬性"
    Public Property MyName() As String
        Get
            Return If(Me.ViewState("MyName") Is Nothing OrElse String.IsNullOrEmpty(Me.ViewState("MyName").ToString), "", Me.ViewState("MyName").ToString())
        End Get
        Set(ByVal value As String)
            Me.ViewState("MyName") = value
        End Set
    End Property

    Public Property DBTableName() As String
        Get
            Return If(Me.ViewState("DBTableName") Is Nothing OrElse String.IsNullOrEmpty(Me.ViewState("DBTableName").ToString), "", Me.ViewState("DBTableName").ToString())
        End Get
        Set(ByVal value As String)
            Me.ViewState("DBTableName") = value
        End Set
    End Property

    Public Property DBFieldName() As String
        Get
            Return If(Me.ViewState("DBFieldName") Is Nothing OrElse String.IsNullOrEmpty(Me.ViewState("DBFieldName").ToString), "", Me.ViewState("DBFieldName").ToString())
        End Get
        Set(ByVal value As String)
            Me.ViewState("DBFieldName") = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain field, not ViewState, so DBFieldValue does not persist between postbacks
    ''' unless it is set again on each request.
    ''' </summary>
    Private strDBFieldValue As String
    Public Property DBFieldValue() As String
        Get
            Return strDBFieldValue
        End Get
        Set(ByVal value As String)
            strDBFieldValue = value
        End Set
    End Property

    Public Property DBFieldDataType() As Data.SqlDbType
        Get
            ' An unset value reads as VarChar, the same default the checkbox control uses.
            Return If(Me.ViewState("DBFieldDataType") Is Nothing, Data.SqlDbType.VarChar, CInt(Me.ViewState("DBFieldDataType")))
        End Get
        Set(ByVal value As Data.SqlDbType)
            Me.ViewState("DBFieldDataType") = value
        End Set
    End Property

    Public Property WhereText() As String
        Get
            Return If(Me.ViewState("MyWhereText") Is Nothing OrElse String.IsNullOrEmpty(Me.ViewState("MyWhereText").ToString), "", Me.ViewState("MyWhereText").ToString())
        End Get
        Set(ByVal value As String)
            Me.ViewState("MyWhereText") = value
        End Set
    End Property

    Public Property WhereOperator() As MyEnumTools.EnumSQL.WhereOperatorType
        Get
            Return If(Me.ViewState("MyWhereOperator") Is Nothing, MyEnumTools.EnumSQL.WhereOperatorType.EQ, CInt(Me.ViewState("MyWhereOperator")))
        End Get
        Set(ByVal value As MyEnumTools.EnumSQL.WhereOperatorType)
            Me.ViewState("MyWhereOperator") = value
        End Set
    End Property
#End Region


    Private FCachedSelectedValue As String
    ' 設定「選取的值」。（當SelectedValue內容異動時，自動新增下拉清單的選項）
    Public Overrides Property SelectedValue() As String
        Get
            Return MyBase.SelectedValue
        End Get
        Set(ByVal value As String)
            Dim li As ListItem
            ' 搜尋現有選項
            li = Items.FindByValue(value)
            If Not li Is Nothing Then
                ' 已經存在
            Else
                ' 不存在，新增一組
                li = New ListItem(value, value)
                MyBase.Items.Add(li)
            End If
            ' Once a matching item is certain to exist, selection always goes through the base
            ' setter.
            MyBase.SelectedValue = value
        End Set
    End Property

    Public Function GetValue() As String Implements IMyControls.GetValue
        ' The override getter simply returns the base SelectedValue, so an empty list yields an
        ' empty string.
        Return Me.SelectedValue
    End Function
End Class
