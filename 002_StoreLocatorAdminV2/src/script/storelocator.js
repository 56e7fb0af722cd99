// The script that the embed snippet from samplecode.aspx loads (web.config strScriptURL) on the customer's page.
// storelocator(form) sends the visitor to locator.aspx on the site that served this script, with the snippet's
// ZIP code, the position of the chosen distance and count (-1 where their box is unchecked) and the uid, and
// returns false so that the customer's page does not post.
var storelocatorSite = (function () {
    var scripts = document.getElementsByTagName("script");
    for (var i = scripts.length - 1; i >= 0; i--) {
        if (/script\/storelocator\.js/i.test(scripts[i].src)) {
            return scripts[i].src.replace(/script\/storelocator\.js.*$/i, "");
        }
    }
    return "";
})();

function storelocator(form) {
    var query = "zip=" + encodeURIComponent(form.zip.value);
    if (form.range) {
        query += "&range=" + (form.chkRange.checked ? form.range.selectedIndex : -1);
    }
    if (form.record) {
        query += "&record=" + (form.chkRecord.checked ? form.record.selectedIndex : -1);
    }
    query += "&uid=" + encodeURIComponent(form.uid.value);
    window.location.href = storelocatorSite + "locator.aspx?" + query;
    return false;
}
