// loadFeed(itemID, anchor): shows a feed item (feedservice.asmx GetFeedItem) below its link.
function loadFeed(itemID, anchor) {
    $.post(document.getElementById('hdnRootUrl').value + 'feedservice.asmx/GetFeedItem', { ItemID: itemID }, function (xml) {
        var parts = $(xml).find('string').map(function () { return $(this).text(); }).get();
        $(anchor).next('.feeditembody').remove();
        $('<div class="feeditembody"></div>').html(parts.join('')).insertAfter(anchor);
    });
}
