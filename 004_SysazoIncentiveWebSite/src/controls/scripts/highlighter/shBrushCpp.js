// Brush Cpp of the code highlighter (shCore.js); the code calls nothing of it.
