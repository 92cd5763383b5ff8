<%@ WebService Class="HeroWebService.HeroWebService" %>
