// loadFeed(itemID, anchor): shows a feed item (feedservice.asmx GetFeedItem) below its link.
function loadFeed(itemID, anchor) {
    $.post(document.getElementById('hdnRootUrl').value + 'feedservice.asmx/GetFeedItem', { ItemID: itemID }, function (xml) {
        var parts = $(xml).find('string').map(function () { return $(this).text(); }).get();
        $(anchor).next('.feeditembody').remove();
        $('<div class="feeditembody"></div>').html(parts.join('')).insertAfter(anchor);
    });
}

// loadFeedPackage(id, slug, pageSize): fills the feed package widget (public/widgets/feedpackage.ascx,
// element id) with the package's title, byline and first page of items (feedservice.asmx GetFeedItems);
// its "more" link appends the next page (AppendFeedItems) while the package has more items.
function loadFeedPackage(id, slug, pageSize) {
    var box = $('#' + id), url = document.getElementById('hdnRootUrl').value + 'feedservice.asmx/', pageIndex = 0, itemCount = 0;
    var show = function (xml) {
        var parts = $(xml).find('string').map(function () { return $(this).text(); }).get();
        box.find('.feeditems').append(parts[2]);
        itemCount = parseInt(parts[3], 10) || 0;
        box.find('.more').toggle((pageIndex + 1) * pageSize < itemCount);
        return parts;
    };
    box.find('.more').unbind('click').click(function () {
        pageIndex++;
        $.post(url + 'AppendFeedItems', { Slug: slug, PageIndex: pageIndex, PageSize: pageSize, ItemCount: itemCount }, show);
        return false;
    });
    $.post(url + 'GetFeedItems', { Slug: slug, PageSize: pageSize }, function (xml) {
        var parts = show(xml);
        box.children('.title').text(parts[0]);
        box.children('.byline').html(parts[1]);
    });
}
