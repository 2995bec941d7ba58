' Wraps a text HTML input so it also carries a display name, a table name, a field name, a SQL
' data type and a filter text with operator, each kept in view state across postbacks. GetValue
' exposes the typed value through IMyControls. The PreRender handler adds the name, table and
' field as attributes. RenderAttributes keeps the type and filter settings off the written tag for
' the length of the write.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports MyExtensionsTools
Imports MyEnumTools.EnumSQL

Public Class MyInputText
    Inherits System.Web.UI.HtmlControls.HtmlInputText
    Implements IMyControls

    ''' <summary>
    ''' An unset key and an empty stored string both come back as an empty string, never Nothing.
    ''' </summary>
    Public Property MyName() As String
        Get
            If ViewState("MyName") Is Nothing OrElse String.IsNullOrEmpty(ViewState("MyName").ToString()) Then
                Return ""
            Else
                Return ViewState("MyName").ToString()
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("MyName") = Value
        End Set
    End Property

    Public Property DBTableName() As String
        Get
            If ViewState("DBTableName") Is Nothing OrElse String.IsNullOrEmpty(ViewState("DBTableName").ToString()) Then
                Return ""
            Else
                Return ViewState("DBTableName").ToString()
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("DBTableName") = Value
        End Set
    End Property

    Public Property DBFieldName() As String
        Get
            If ViewState("DBFieldName") Is Nothing OrElse String.IsNullOrEmpty(ViewState("DBFieldName").ToString()) Then
                Return ""
            Else
                Return ViewState("DBFieldName").ToString()
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("DBFieldName") = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to VarChar until a type is assigned. The stored enum is turned into an integer and
    ''' cast back on each read.
    ''' </summary>
    Public Property DBFieldDataType() As SqlDbType
        Get
            If ViewState("DBFieldDataType") Is Nothing Then
                Return SqlDbType.VarChar
            Else
                Return CType(CInt(ViewState("DBFieldDataType")), SqlDbType)
            End If
        End Get
        Set(ByVal Value As SqlDbType)
            ViewState("DBFieldDataType") = Value
        End Set
    End Property

#Region "Where values"
    ''' <summary>
    ''' Uses the key MyWhereText. An empty filter text reads the same as one never set.
    ''' </summary>
    Public Property WhereText() As String
        Get
            If ViewState("MyWhereText") Is Nothing OrElse String.IsNullOrEmpty(ViewState("MyWhereText").ToString()) Then
                Return ""
            Else
                Return ViewState("MyWhereText").ToString()
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("MyWhereText") = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the key MyWhereOperator and falls back to Equal when nothing was stored.
    ''' </summary>
    Public Property WhereOperator() As WhereOperatorType
        Get
            If ViewState("MyWhereOperator") Is Nothing Then
                Return WhereOperatorType.Equal
            Else
                Return CType(CInt(ViewState("MyWhereOperator")), WhereOperatorType)
            End If
        End Get
        Set(ByVal Value As WhereOperatorType)
            ViewState("MyWhereOperator") = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns the input's Value, which is the text the user typed as posted back.
    ''' </summary>
    Public Function GetValue() As String Implements IMyControls.GetValue
        Return [Value]
    End Function

    ''' <summary>
    ''' These attribute names are the same keys the properties read, so each value lands on the tag,
    ''' and an unset one is written as empty.
    ''' </summary>
    Private Sub MyInputText_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        MyBase.Attributes.Add("DBFieldName", DBFieldName)
        MyBase.Attributes.Add("MyName", MyName)
        MyBase.Attributes.Add("DBTableName", DBTableName)
    End Sub

    ''' <summary>
    ''' An HTML control writes each view state key as an attribute, so the data type and filter
    ''' settings are taken out while the tag is written and put back after.
    ''' </summary>
    Protected Overrides Sub RenderAttributes(ByVal writer As HtmlTextWriter)
        ' Capturing the values first lets them be restored after the base writer runs. A key that
        ' held Nothing is not written back, so it stays removed. Example: with WhereOperator set
        ' and no filter text, only MyWhereOperator returns to view state after the tag is written.
        Dim keys As String() = {"DBFieldDataType", "MyWhereText", "MyWhereOperator"}
        Dim values As Object() = Array.ConvertAll(keys, Function(key) ViewState(key))
        Array.ForEach(keys, AddressOf ViewState.Remove)
        MyBase.RenderAttributes(writer)
        For i As Integer = 0 To keys.Length - 1
            If values(i) IsNot Nothing Then ViewState(keys(i)) = values(i)
        Next
    End Sub
End Class
