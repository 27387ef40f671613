// Code highlighter that the default macro adds to pages with <pre class="brush: ..."> blocks:
// SyntaxHighlighter.all() marks those blocks for the highlighter stylesheet.
var SyntaxHighlighter = {
    config: { stripBrs: false },
    brushes: {},
    all: function () {
        var run = function () {
            var blocks = document.getElementsByTagName('pre');
            for (var i = 0; i < blocks.length; i++) {
                if (blocks[i].className.indexOf('brush:') == -1) continue;
                if (SyntaxHighlighter.config.stripBrs) blocks[i].innerHTML = blocks[i].innerHTML.replace(/<br\s*\/?>/gi, '\n');
                blocks[i].className += ' syntaxhighlighter';
            }
        };
        if (window.addEventListener) window.addEventListener('load', run, false); else window.attachEvent('onload', run);
    }
};
