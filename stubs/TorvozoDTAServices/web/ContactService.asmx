<%@ WebService Language="C#" Class="TorvozoDTAServices.ContactService" %>
