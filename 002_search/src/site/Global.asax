<%@ Application Language="C#" Inherits="search.Global" %>
