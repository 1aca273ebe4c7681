<%@ Page Language="vb" MasterPageFile="~/MasterPage.Master" %>
