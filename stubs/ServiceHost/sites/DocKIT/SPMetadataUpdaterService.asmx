<%@ WebService Language="C#" Class="Pelvera.DocKIT.Services.SPMetadataUpdaterService, Pelvera.DocKIT.Services" %>
