<%@ Application Inherits="WebDialogs_Example_VB_Application.Global" %>
