<%@ WebService Language="C#" Class="TorvozoDTAServices.InventoryService" %>
