// Registered on every page by PageBase for Flash content; no page calls a function of it.
