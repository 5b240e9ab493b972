<%@ Application Codebehind="Global.asax.cs" Inherits="BrileDor.MvcApplication" Language="C#" %>
