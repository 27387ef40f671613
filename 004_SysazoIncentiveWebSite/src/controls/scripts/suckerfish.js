// Registered for Internet Explorer 6 by the site master; the code calls nothing of it.
