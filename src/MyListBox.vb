' Extends the standard list box so it also carries a display name, a table name, a field name, a
' SQL data type and a filter text with operator, kept in view state across postbacks. GetValue
' collects every selected item's value into one comma-separated string for code that reads through
' IMyControls. The PreRender handler adds the name, table and field as attributes on the rendered
' select tag. The type and filter settings are not written there, since the list box keeps its
' attributes apart from these keys.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports MyExtensionsTools
Imports MyEnumTools.EnumSQL

Public Class MyListBox
    Inherits System.Web.UI.WebControls.ListBox
    Implements IMyControls

    ''' <summary>
    ''' A key that is missing or holds an empty string reads as an empty string.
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
    ''' Without a stored type this reads as VarChar. A stored value is cast back from its integer
    ''' form.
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
    ''' Kept under MyWhereText. An empty filter text cannot be told apart from an unset one.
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
    ''' Kept under MyWhereOperator and defaults to Equal.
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
    ''' Walks the items in list order, so the values come out in item order, not in the order they
    ''' were selected.
    ''' </summary>
    Public Function GetValue() As String Implements IMyControls.GetValue
        Dim retStr As String = ""
        For Each lItem As ListItem In MyBase.Items
            ' Each selected value is followed by a comma, so the string always ends with one extra
            ' comma when anything was selected.
            If lItem.Selected Then retStr = retStr & lItem.Value & ","
        Next
        ' Drops that trailing comma. Example: with values 1, 2 and 3 where 1 and 3 are selected,
        ' the loop builds "1,3," and this returns "1,3". With nothing selected, the length is zero
        ' and the empty string is returned. A selected item whose value is empty still adds a
        ' comma, so selecting "" and "2" gives ",2".
        If retStr.Length > 0 Then retStr = retStr.Substring(0, retStr.Length - 1)
        Return retStr
    End Function

    ''' <summary>
    ''' The name, table and field land on the tag as attributes, each written as an empty string
    ''' when unset.
    ''' </summary>
    Private Sub MyListBox_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        MyBase.Attributes.Add("DBFieldName", DBFieldName)
        MyBase.Attributes.Add("MyName", MyName)
        MyBase.Attributes.Add("DBTableName", DBTableName)
    End Sub
End Class
