// $(input).autocomplete(url, options): suggests the terms that the web service at url
// (services/servicehelper.asmx/AutoComplete, JSON: q, limit) returns for the typed text.
(function ($) {
    $.fn.autocomplete = function (url, options) {
        return this.each(function () {
            var input = $(this);
            var list = $('<ul class="autocomplete"></ul>').hide().insertAfter(input);
            input.attr('autocomplete', 'off').keyup(function () {
                var q = input.val();
                if (q.length < 2) { list.hide(); return; }
                $.ajax({ type: 'POST', url: url, contentType: 'application/json; charset=utf-8', dataType: 'json',
                    data: JSON.stringify({ q: q, limit: 10 }),
                    success: function (result) {
                        var terms = $.parseJSON(result.d);
                        list.empty();
                        $.each(terms, function (i, term) {
                            $('<li></li>').text(term).click(function () { input.val(term); list.hide(); }).appendTo(list);
                        });
                        list.toggle(terms.length > 0);
                    }
                });
            });
        });
    };
})(jQuery);
