<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPage/List.Master" CodeBehind="main.aspx.vb" Inherits="main" %>

<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder_CSS" runat="server">
    <style type="text/css">

        .table4 {
            font-size: 12px;
            width: 100%;
        }

            .table4 td {
                border: solid 1px #ffffff;
                background: #FFFFFF;
            }

            .table4 tr:hover {
                border: solid 1px red;
                background: #95C0EB;
            }

            .table4 .left {
                width: 15%;
                text-align: right;
                background: #f4f4f4;
            }


            .table4 .Label1 {
                background: #8F8F8F;
            }

            .table4 td .row5 {
                background: #ffffff;
                color: #000000;
                cursor: pointer;
            }


        .btnStyle {
            background-image: url("/Images/ButtonBG.png");
            text-align: center;
            width: 71px;
            height: 27px;
            color: #FFFFFF;
        }

            .btnStyle:hover {
                background-image: url("/Images/ButtonHover.png");
            }

            .btnStyle:active {
                background-image: url("/Images/ButtonClick.png");
            }
    </style>
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder_Main" runat="server">
  
    <div align="center">
        <asp:Label ID="Label_DataSize" runat="server" CssClass="font12_77"></asp:Label>
        <br>
        <asp:Label ID="Label_LogSize" runat="server" CssClass="font12_77"></asp:Label>
        <br>
        <asp:Label ID="Label_Date" runat="server" CssClass="font12_77"></asp:Label>
        <br>
        <asp:Label ID="Label_Count" runat="server" CssClass="font12_77"></asp:Label>

    </div>
</asp:Content>
