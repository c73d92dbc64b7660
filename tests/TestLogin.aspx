<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.Tests.TestLogin" %>
