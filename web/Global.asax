<%@ Application Language="C#" %>
<script runat="server">
    // The service starts with the application (GGlobal.Application_Start) and ends with it.
    void Application_Start(object sender, EventArgs e) { GWSDTA.GGlobal.Application_Start(); }
    void Application_End(object sender, EventArgs e) { GWSDTA.GGlobal.Application_End(); }
</script>
