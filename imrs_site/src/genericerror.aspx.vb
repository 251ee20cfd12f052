Option Strict On
Option Explicit On 

Imports System.Web
Imports System.Web.SessionState

Partial Public Class genericerror
    Inherits System.Web.UI.Page


End Class
