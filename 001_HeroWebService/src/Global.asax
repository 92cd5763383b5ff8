<%@ Application Inherits="HeroWebService.Global" %>
