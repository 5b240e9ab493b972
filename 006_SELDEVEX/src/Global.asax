<%@ Application Inherits="OneGradeWeb.MvcApplication" Language="C#" %>
