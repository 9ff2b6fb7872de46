<%@ Application Codebehind="Global.asax.vb" Inherits="vbTracing.Global" %>
