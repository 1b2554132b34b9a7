<%@ WebService Language="C#" Class="TorvozoDTAServices.ConfigurationService" %>
