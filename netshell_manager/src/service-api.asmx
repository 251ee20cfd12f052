<%@ WebService Language="VB" Class="netshell_manager.ServiceGx" %>
