<%@ Application Language="C#" Inherits="torriZa.Global_asax" %>
