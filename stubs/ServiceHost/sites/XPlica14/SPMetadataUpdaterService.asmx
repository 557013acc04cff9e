<%@ WebService Language="C#" Class="Pelvera.XPlica.Services14.SPMetadataUpdaterService, Pelvera.XPlica.Services14" %>
