<%@ Application Language="vb" Codebehind="Global.asax.vb" Inherits="_mirerix.Global" %>
