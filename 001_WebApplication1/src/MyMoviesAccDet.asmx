<%@ WebService Language="C#" Class="WebApplication1.MyMoviesAccDet" %>
