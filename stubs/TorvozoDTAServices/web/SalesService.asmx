<%@ WebService Language="C#" Class="TorvozoDTAServices.SalesService" %>
