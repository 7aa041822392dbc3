<%@ WebService Class="DatumDealServer.WebDatumDeal, DatumDealServer" %>
