// The editor's context menu (UI/Controls/ContextMenu.vb renders each menu of contextmenu.xml as a hidden
// div contextmenu_<id> and an empty divMainContextMenu) and the functions that the menu's dialogs and the
// edit page call on the editor's page. The editor is the RadEditor stand-in: a textarea <editor>_Content
// whose text is posted through the hidden field <editor>_Value, which follows the textarea's change event.
var ContextMenu_Editor = null;

// A right click in an editor opens the menu "main" at the pointer; a click elsewhere closes it.
document.addEventListener('contextmenu', function (e) {
    var main = document.getElementById('divMainContextMenu');
    if (!main || !TextEditor_IsEditor(e.target)) return;
    e.preventDefault();
    ContextMenu_Editor = e.target;
    if (main.parentNode != document.body) document.body.appendChild(main);
    main.style.left = e.pageX + 'px';
    main.style.top = e.pageY + 'px';
    ContextMenu_DisplayMenu('main');
}, false);
document.addEventListener('click', function () { KillContextMenu(); }, false);
// Typing in an editor leaves unsaved changes (Global_ConfirmLeave asks before leaving them).
document.addEventListener('input', function (e) { if (TextEditor_IsEditor(e.target)) Global_IsDirty = true; }, false);

// Shows menu <id> in divMainContextMenu. A menu with a frame loads its framesource (from the site's root)
// with the editor's selected text (selectedtext), which the link dialogs read.
function ContextMenu_DisplayMenu(id) {
    var main = document.getElementById('divMainContextMenu');
    var menu = document.getElementById('contextmenu_' + id);
    if (!main || !menu) return;
    main.innerHTML = menu.innerHTML;
    var frame = main.getElementsByTagName('iframe')[0];
    main.style.width = frame ? '450px' : '';
    if (frame) {
        frame.style.height = '320px';
        frame.src = document.getElementById('hdnRootUrl').value + menu.getAttribute('framesource') + '&selectedtext=' + encodeURIComponent(TextEditor_GetSelection());
    }
    main.style.display = '';
}

// Runs the editor command that an item names (action: the function TextEditor_<action>) and closes the
// menu. requirestool names the editor tool the command needs; the stand-in editor has every command.
function ContextMenu_ExecuteFunction(action, requirestool) {
    KillContextMenu();
    var command = window['TextEditor_' + action];
    if (typeof command == 'function') command();
}

function KillContextMenu() {
    var main = document.getElementById('divMainContextMenu');
    if (!main) return;
    main.style.display = 'none';
    main.innerHTML = '';
}

function TextEditor_IsEditor(element) {
    return element && element.tagName == 'TEXTAREA' && element.parentNode && /\bRadEditor\b/.test(element.parentNode.className);
}

// The editor the menu was opened on, else the page's first editor.
function TextEditor_GetTextArea() {
    if (ContextMenu_Editor) return ContextMenu_Editor;
    var areas = document.getElementsByTagName('textarea');
    for (var i = 0; i < areas.length; i++) {
        if (TextEditor_IsEditor(areas[i])) return areas[i];
    }
    return null;
}

function TextEditor_GetSelection() {
    var area = TextEditor_GetTextArea();
    return area ? area.value.substring(area.selectionStart, area.selectionEnd) : '';
}

function TextEditor_Encode(text) {
    return String(text).replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;').replace(/"/g, '&quot;');
}

// Puts the HTML in place of the editor's selection; the change event carries it into the posted value.
function TextEditor_InsertHtml(html) {
    var area = TextEditor_GetTextArea();
    if (!area) return;
    var start = area.selectionStart;
    area.value = area.value.substring(0, start) + html + area.value.substring(area.selectionEnd);
    area.selectionStart = area.selectionEnd = start + html.length;
    var e = document.createEvent('HTMLEvents');
    e.initEvent('change', true, false);
    area.dispatchEvent(e);
    Global_IsDirty = true;
}

// Code as a block of the code highlighter (shCore.js) for the language (its brush name: csharp, vb, js, ...).
function TextEditor_InsertCode(code, language) {
    TextEditor_InsertHtml('<pre class="brush: ' + TextEditor_Encode(language) + '">' + TextEditor_Encode(code) + '</pre>');
}

function TextEditor_InsertImage(url, alt) {
    TextEditor_InsertHtml('<img src="' + TextEditor_Encode(url) + '" alt="' + TextEditor_Encode(alt) + '" />');
}

// A link to url around the selected text, else around text (or the url itself).
function TextEditor_InsertLinkExt(url, text, target) {
    var selected = TextEditor_GetSelection();
    TextEditor_InsertHtml('<a href="' + TextEditor_Encode(url) + '"' + (target ? ' target="' + target + '"' : '') + '>' + (selected || TextEditor_Encode(text || url)) + '</a>');
}

// target is the tag's kind as LinkToTag lists them: 0 wiki articles, 1 blog posts, 2 all content.
function TextEditor_InsertLinkToTag(tag, target) {
    TextEditor_InsertLinkExt(document.getElementById('hdnRootUrl').value + ['wiki/tag/', 'blog/tag/', 'tag/'][target] + encodeURIComponent(tag), tag);
}

function TextEditor_InsertLinkToUser(slug, name) {
    TextEditor_InsertLinkExt(document.getElementById('hdnRootUrl').value + 'user/' + encodeURIComponent(slug), name);
}

// An upload in the temporary folder (AttachFile, UploadFlash): an image as a linked image, a flash file as
// an embed, anything else as a link. The temp* attributes carry the file's data to PageHelper.UpdateImageSource,
// which stores the file with the page on saving and points the element at it (an embed's file is read from href).
// fileName comes HTML-encoded.
function TextEditor_InsertUploadedImageAsLink(url, id, contentType, description, size, title, fileName) {
    var name = title ? TextEditor_Encode(title) : fileName;
    var temp = ' tempid="' + id + '" tempcontenttype="' + TextEditor_Encode(contentType) + '" tempsize="' + size + '" tempdescription="' + TextEditor_Encode(description) + '" tempname="' + name + '"';
    url = TextEditor_Encode(url);
    if (contentType.indexOf('image/') == 0) {
        TextEditor_InsertHtml('<a href="' + url + '"><img src="' + url + '" alt="' + name + '" temphref="1"' + temp + ' /></a>');
    } else if (/\.swf$/i.test(url) || contentType.indexOf('flash') > -1) {
        TextEditor_InsertHtml('<embed type="application/x-shockwave-flash" src="' + url + '" href="' + url + '"' + temp + ' />');
    } else {
        TextEditor_InsertHtml('<a href="' + url + '"' + temp + '>' + name + '</a>');
    }
}

// Adds a tag (from the edit page's tag cloud) to the tag box named by hdnCurrentTagTextBoxID, unless it is
// listed already. The field names the tag box's watermark extender, whose client behaviour holds the box;
// the stand-in extender has none, so then its box (txtTags beside wmTags) is taken. The second argument
// (false from the tag cloud) is not used.
function TextEditor_AddTagInternal(tag, external) {
    var id = document.getElementById('hdnCurrentTagTextBoxID').value;
    var behavior = window.$find ? $find(id) : null;
    var box = behavior ? behavior.get_element() : document.getElementById(id.replace(/wmTags$/, 'txtTags'));
    if (!box) return;
    var tags = box.value.split(',');
    for (var i = 0; i < tags.length; i++) {
        if (tags[i].replace(/^\s+|\s+$/g, '').toLowerCase() == tag.toLowerCase()) return;
    }
    box.value = box.value.replace(/^\s+|[\s,]+$/g, '') + (box.value.replace(/\s+/g, '') == '' ? '' : ', ') + tag;
    Global_IsDirty = true;
}
