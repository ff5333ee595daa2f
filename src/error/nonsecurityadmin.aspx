<%@ Page Language="vb" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head><title>Access Denied</title></head>
<body>
    You need the Security Administrator role for this page. Please ask a Security Administrator to grant it to you.
</body>
</html>
