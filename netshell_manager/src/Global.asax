<%@ Application Inherits="netshell_manager.Global" Language="VB" %>
