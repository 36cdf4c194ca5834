// The published album pages (template/album.html and albumhd.html): Album.init(type, id), type "media" or
// "hdmedia" and id the album's ID, lists the album's videos from aml.ashx, with its pages and orders.
var Album = {
    type: "", id: "", pageCount: 0,
    get: function (q, done) {
        var x = new XMLHttpRequest();
        x.open("GET", "/aml.ashx?id=" + Album.id + "&type=" + Album.type + "&" + q, true);
        x.onload = function () { done(x.responseText); };
        x.send();
    },
    list: function (page, oder) {
        Album.get("action=GetPageData&PageNo=" + page + "&oder=" + oder, function (t) {
            var rows = JSON.parse(t), list = document.getElementById("list"), pages = document.getElementById("pages");
            list.innerHTML = "";
            for (var i = 0; i < rows.length; i++) {
                var li = document.createElement("li");
                li.textContent = rows[i].Name + " 上传 " + rows[i].UploadDate + " 播放 " + rows[i].TotalView + " 评分 " + rows[i].PointCount;
                list.appendChild(li);
            }
            pages.textContent = "第 " + page + " / " + Album.pageCount + " 页 ";
            if (page > 1) Album.button(pages, "上一页", page - 1, oder);
            if (page < Album.pageCount) Album.button(pages, "下一页", page + 1, oder);
        });
    },
    button: function (pages, text, page, oder) {
        var b = document.createElement("input");
        b.type = "button"; b.value = text; b.onclick = function () { Album.list(page, oder); };
        pages.appendChild(b);
    },
    init: function (type, id) {
        Album.type = type; Album.id = id;
        Album.get("action=GetPageCount", function (t) { Album.pageCount = parseInt(t, 10); Album.list(1, "UploadDate"); });
    }
};
