// Registered by the Comments control; the code calls no function of it.
