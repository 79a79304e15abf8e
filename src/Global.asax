<%@ Application Language="VB" Inherits="ASP.global_asax" ClassName="SiteApplication" %>
