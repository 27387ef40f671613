// Scripts of every page (PageBase registers this file): popups, the comment form, menus and
// keyboard shortcuts that the site's controls call.
var Global_IsDirty = false;
var Global_Popup = null;
var Global_Dimmer = null;

function Global_ShowPopup(id, anchor, dimmerId, zIndex) {
    Global_ClosePopup();
    Global_Popup = document.getElementById(id);
    // A script block of the server can run before the page's body is there: it opens once loaded.
    if (!Global_Popup && document.readyState == 'loading')
        document.addEventListener('DOMContentLoaded', function () { Global_ShowPopup(id, anchor, dimmerId, zIndex); });
    if (!Global_Popup) return false;
    Global_Dimmer = dimmerId ? document.getElementById(dimmerId) : null;
    if (Global_Dimmer) Global_Dimmer.style.display = '';
    if (zIndex) Global_Popup.style.zIndex = zIndex;
    Global_Popup.style.display = '';
    Global_Popup.style.visibility = 'visible';
    return false;
}

function Global_ClosePopup() {
    if (Global_Popup) Global_Popup.style.display = 'none';
    if (Global_Dimmer) Global_Dimmer.style.display = 'none';
    Global_Popup = null;
    Global_Dimmer = null;
}

// Opens the add-widget form (controls/addwidget.ascx) for a widget or blog of the given type.
function Global_OpenWidgetWindow(id, anchor, evt, type) {
    document.getElementById('hdnWidgetID').value = id;
    document.getElementById('hdnWidgetType').value = type;
    return Global_ShowPopup('divAddWidget', anchor, 'divBackgroundDimmer');
}

function ShowCommentForm(anchor) {
    document.getElementById('commentform').style.display = '';
}

function ReplyOnComment(id, anchor) {
    ShowCommentForm(anchor);
}

// Opens or closes a click-to-open submenu of the Menu control.
function showlayer(id) {
    var item = document.getElementById(id);
    if (item) item.className = item.className.indexOf(' open') > -1 ? item.className.replace(' open', '') : item.className + ' open';
}

function Form_OnSubmit() {
    Global_IsDirty = false;
}

function bubbleEvent(e) {
    e = e || window.event;
    if (e.stopPropagation) e.stopPropagation(); else e.cancelBubble = true;
}

function SetPreviewSize() {
    var preview = document.getElementById('divPreviewContainer');
    // Run by a server script block before the page's body is there: it sizes once loaded.
    if (!preview && document.readyState == 'loading')
        document.addEventListener('DOMContentLoaded', SetPreviewSize);
    if (preview) {
        preview.style.width = Math.round(document.documentElement.clientWidth * 0.8) + 'px';
        preview.style.height = Math.round(document.documentElement.clientHeight * 0.8) + 'px';
    }
}

// shortcut.add("Ctrl+Shift+E", function () {...}) runs the function on that key combination.
var shortcut = {
    add: function (combination, callback) {
        var keys = combination.toLowerCase().split('+');
        var key = keys[keys.length - 1];
        var handler = function (e) {
            e = e || window.event;
            var code = e.keyCode || e.which;
            if ((keys.indexOf('ctrl') > -1) != e.ctrlKey || (keys.indexOf('shift') > -1) != e.shiftKey || (keys.indexOf('alt') > -1) != e.altKey) return;
            if (String.fromCharCode(code).toLowerCase() != key) return;
            callback();
            if (e.preventDefault) e.preventDefault();
            return false;
        };
        if (document.addEventListener) document.addEventListener('keydown', handler, false); else document.attachEvent('onkeydown', handler);
    }
};

// The edit page sets window.onbeforeunload to this and its question in hdnOnLeaveMessage: asks before
// leaving unsaved changes, unless the page's save or cancel set Global_IsDirtyOverride.
var Global_IsDirtyOverride = false;
function Global_ConfirmLeave() {
    var message = document.getElementById('hdnOnLeaveMessage');
    if (Global_IsDirty && !Global_IsDirtyOverride && message) return message.value;
}

// Run by a dialog that handed its result to the editor (AttachFile, UploadFlash): empties its text fields
// for the next one, once the page is loaded.
function Rebind() {
    if (document.readyState == 'loading') {
        document.addEventListener('DOMContentLoaded', Rebind, false);
        return;
    }
    var inputs = document.getElementsByTagName('input');
    for (var i = 0; i < inputs.length; i++) {
        if (inputs[i].type == 'text') inputs[i].value = '';
    }
}

// Run on loading a dialog with a result list (LinkToUserForArtifact in Internet Explorer): shows the list.
function StartupScript(id) {
    var list = document.getElementById(id);
    if (list) list.style.display = '';
}
