// The user forms' province and city lists (UserAdd, UserInfoUpdate, the member's UserInfo).
// setValue(province, city): the stored values become the selected options, so a save posts them back.
function setValue(province, city) {
    var pick = function (id, v) {
        var s = document.getElementById(id); if (!s || !v) return;
        for (var i = 0; i < s.options.length; i++) if (s.options[i].value == v) { s.selectedIndex = i; return; }
        s.options.add(new Option(v, v)); s.selectedIndex = s.options.length - 1;
    };
    pick('ctl00_ContentPlaceHolder1_Province', province); pick('ctl00_ContentPlaceHolder1_City', city);
}
