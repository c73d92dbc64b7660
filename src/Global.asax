<%@ Application Language="C#" Inherits="WEBJWGL20.Global" %>
