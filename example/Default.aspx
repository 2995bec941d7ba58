<%@ Page Inherits="MyWebControls.Example.DefaultPage" %>
<%@ Register Assembly="MyWebControls" Namespace="MyWebControls" TagPrefix="my" %>
<!DOCTYPE html>
<html>
<head><title>MyWebControls</title></head>
<body>
<form id="form1" runat="server">
    <my:MyTextBox ID="txtName" runat="server" DBTableName="Customer" DBFieldName="Name" MyName="Name" /><br />
    <my:MyInputText ID="txtPhone" runat="server" DBTableName="Customer" DBFieldName="Phone" /><br />
    <my:MyInputHidden ID="hidId" runat="server" Value="42" DBTableName="Customer" DBFieldName="Id" MyName="Key" />
    <my:MyLabel ID="lblNote" runat="server" Text="Note" DBTableName="Customer" DBFieldName="Note" /><br />
    <my:MyCheckBox ID="chkActive" runat="server" Text="Active" DBTableName="Customer" DBFieldName="Active" MyName="Active" /><br />
    <my:MyDropDownList ID="ddlCity" runat="server" DBTableName="Customer" DBFieldName="City">
        <asp:ListItem>Taipei</asp:ListItem>
        <asp:ListItem>Tainan</asp:ListItem>
    </my:MyDropDownList><br />
    <my:MyListBox ID="lstTags" runat="server" SelectionMode="Multiple" DBTableName="Customer" DBFieldName="Tags">
        <asp:ListItem>red</asp:ListItem>
        <asp:ListItem>green</asp:ListItem>
        <asp:ListItem>blue</asp:ListItem>
    </my:MyListBox><br />
    <my:MyButtonConfirm ID="btnSave" runat="server" Text="Save" ConfirmMessage1="Save?" ConfirmMessage2="Really save?" />
    <my:MyButtonDel ID="btnDelete" runat="server" />
    <my:MyButton ID="btnPlain" runat="server" Text="Refresh" />
    <my:MyRepeater ID="rptValues" runat="server">
        <ItemTemplate><div><%# Container.DataItem %></div></ItemTemplate>
    </my:MyRepeater>
</form>
</body>
</html>
