<%@ Page Language="VB" %>
<!DOCTYPE html>
<html>
<head><title>Session ended</title></head>
<body>
  <p>Your session has ended.</p>
  <a href="Login.aspx">Log in again</a>
</body>
</html>
