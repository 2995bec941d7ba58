' Wraps a CheckBox with database-mapping metadata kept in ViewState so that it survives postbacks.
' At PreRender the table, field and name values are copied onto the rendered element as HTML
' attributes. GetValue turns the checked state into a string through the ToMyBooleanToString
' extension, for callers that work through IMyControls.
Imports System.Web.UI.WebControls
Imports MyExtensionsTools
Public Class MyCheckBox
    Inherits CheckBox
    Implements IMyControls

    ''' <summary>
    ''' This runs at PreRender, so the rendered values are whatever was assigned earlier in the page
    ''' cycle. An unset property renders as an empty attribute value.
    ''' </summary>
    Private Sub MyCheckBox_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Me.Attributes.Add("DBFieldName", DBFieldName)
        Me.Attributes.Add("MyName", MyName)
        Me.Attributes.Add("DBTableName", DBTableName)
    End Sub

#Region "自定屬性"
    Public Property MyName() As String
        Get
            ' A missing ViewState entry and an empty one both read as an empty string, so this
            ' getter never returns Nothing.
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

    Public Property DBFieldDataType() As Data.SqlDbType
        Get
            ' An unset value reads as VarChar. Otherwise the stored enum is converted to Integer
            ' and back to SqlDbType.
            Return If(Me.ViewState("DBFieldDataType") Is Nothing, Data.SqlDbType.VarChar, CInt(Me.ViewState("DBFieldDataType")))
        End Get
        Set(ByVal value As Data.SqlDbType)
            Me.ViewState("DBFieldDataType") = value
        End Set
    End Property

    Public Property WhereText() As String
        Get
            ' The value is stored under the key MyWhereText, not WhereText, so code reading
            ' ViewState directly must use that key.
            Return If(Me.ViewState("MyWhereText") Is Nothing OrElse String.IsNullOrEmpty(Me.ViewState("MyWhereText").ToString), "", Me.ViewState("MyWhereText").ToString())
        End Get
        Set(ByVal value As String)
            Me.ViewState("MyWhereText") = value
        End Set
    End Property

    Public Property WhereOperator() As MyEnumTools.EnumSQL.WhereOperatorType
        Get
            ' Defaults to EQ when never set, and is stored under the key MyWhereOperator.
            Return If(Me.ViewState("MyWhereOperator") Is Nothing, MyEnumTools.EnumSQL.WhereOperatorType.EQ, CInt(Me.ViewState("MyWhereOperator")))
        End Get
        Set(ByVal value As MyEnumTools.EnumSQL.WhereOperatorType)
            Me.ViewState("MyWhereOperator") = value
        End Set
    End Property
#End Region

    Public Function GetValue() As String Implements IMyControls.GetValue
        ' The exact string form comes entirely from the ToMyBooleanToString extension imported
        ' from MyExtensionsTools.
        Return Me.Checked.ToMyBooleanToString()
    End Function
End Class
