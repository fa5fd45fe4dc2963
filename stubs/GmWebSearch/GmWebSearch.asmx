<%@ WebService Language="VB" Class="GmWebSearchService.GmWebSearch" %>
