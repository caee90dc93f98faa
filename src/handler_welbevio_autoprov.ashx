<%@ WebHandler Language="VB" Class="sandbox_tests_handler_welbevio_autoprov" %>
