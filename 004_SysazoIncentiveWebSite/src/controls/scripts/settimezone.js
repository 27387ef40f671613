// Sends the browser's time zone offset (minutes) to services/servicehelper.asmx SetTimezone.
$(function () {
    $.ajax({ type: 'POST', url: document.getElementById('hdnRootUrl').value + 'services/servicehelper.asmx/SetTimezone',
        contentType: 'application/json; charset=utf-8', dataType: 'json',
        data: JSON.stringify({ Timezone: -new Date().getTimezoneOffset() }) });
});
