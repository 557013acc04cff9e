<%@ WebService Language="C#" Class="Pelvera.XPlica.Services.SPMetadataUpdaterService, Pelvera.XPlica.Services" %>
