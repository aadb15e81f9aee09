<%@ Application Language="C#" Inherits="DBViewPrensa.Global" %>
