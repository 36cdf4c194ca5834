// The published player pages (template/player.html and hdplayer.html): Player.init(type, id), type
// "player" or "hdplayer" and id the video's ID, counts the play and shows the figures (PlayerHandler.ashx),
// the signed-in member (Authenticate.ashx) and the comments (playerCommentdataservice.ashx); ding, cai,
// collect, friend, point and the comment form (SubmitCommentHandler.ashx) answer in the page.
var Player = {
    type: "", id: "", user: "", pageSize: 10,
    $: function (id) { return document.getElementById(id); },
    say: function (text) { Player.$("player-msg").textContent = text; },
    query: function (o) { var s = []; for (var k in o) s.push(k + "=" + encodeURIComponent(o[k])); return s.join("&"); },
    // GET url, or POST data (name=value&...) to it; done gets the answer's text.
    send: function (url, data, done) {
        var x = new XMLHttpRequest();
        x.open(data == null ? "GET" : "POST", url, true);
        if (data != null) x.setRequestHeader("Content-Type", "application/x-www-form-urlencoded");
        x.onload = function () { if (x.status == 200) done(x.responseText); else Player.say(url + ": " + x.status); };
        x.send(data);
    },
    handler: function (o, done) {
        o.type = Player.type; o.id = Player.id;
        Player.send("/PlayerHandler.ashx?" + Player.query(o), null, done);
    },
    init: function (type, id) {
        Player.type = type; Player.id = id;
        Player.handler({}, function (t) { if (t != "success") Player.say(t); Player.figures(); });
        Player.send("/Authenticate.ashx", null, function (t) {
            if (t == "") return;
            Player.user = JSON.parse(t)[0].username;
            Player.$("player-user").textContent = Player.user;
        });
        Player.comments(1);
    },
    // Dig, Pai, Point, PointCount, TotalView and CommentCount into the elements player-<name>.
    figures: function () {
        Player.handler({ func: "init" }, function (t) {
            var f = JSON.parse(t)[0];
            for (var k in f) Player.$("player-" + k).textContent = f[k];
        });
    },
    ding: function () { Player.handler({ func: "ding" }, Player.figures); },
    cai: function () { Player.handler({ func: "cai" }, Player.figures); },
    // collect, friend and point are the signed-in member's: the handler takes the name from the sign-in.
    act: function (func, o, ok) {
        if (Player.user == "") { Player.say("请先登录"); return; }
        o.func = func;
        Player.handler(o, function (t) { Player.say(t == "True" ? ok : t); Player.figures(); });
    },
    collect: function () { Player.act("collect", { url: location.pathname }, "收藏成功"); },
    friend: function () { Player.act("friend", {}, "已加为好友"); },
    point: function () { Player.act("point", { val: Player.$("player-val").value }, "评分成功"); },
    // One page of comments into player-comments, the page links into player-pages.
    comments: function (page) {
        var o = { type: Player.type, id: Player.id, page: page, pageSize: Player.pageSize };
        Player.send("/playerCommentdataservice.ashx?" + Player.query(o), null, function (t) {
            var rows = JSON.parse(t), list = Player.$("player-comments"), info = {};
            list.innerHTML = "";
            for (var i = 0; i < rows.length; i++) {
                if (rows[i].UserName === undefined) { for (var k in rows[i]) info[k] = rows[i][k]; continue; }
                var li = document.createElement("li"), img = document.createElement("img");
                img.src = rows[i].ImageUrl; img.width = 20; img.height = 20; img.alt = "";
                li.appendChild(img);
                li.appendChild(document.createTextNode(" " + rows[i].UserName + " " + rows[i].CreationDate + ": " + rows[i].Context));
                list.appendChild(li);
            }
            var pages = Player.$("player-pages"), n = parseInt(info.page, 10), count = parseInt(info.pageCount, 10);
            pages.innerHTML = "";
            if (info.msg) { list.textContent = info.msg; return; }
            pages.appendChild(document.createTextNode("第 " + n + " / " + count + " 页 "));
            if (n > 1) Player.pageLink(pages, "上一页", n - 1);
            if (n < count) Player.pageLink(pages, "下一页", n + 1);
        });
    },
    pageLink: function (pages, text, page) {
        var b = document.createElement("input");
        b.type = "button"; b.value = text; b.onclick = function () { Player.comments(page); };
        pages.appendChild(b);
    },
    comment: function (form) {
        if (Player.user == "") { Player.say("请先登录"); return false; }
        var o = { type: Player.type, id: Player.id, name: Player.user, msg: form.msg.value, pageSize: Player.pageSize };
        Player.send("/SubmitCommentHandler.ashx", Player.query(o), function (t) {
            if (!/^\d+$/.test(t)) { Player.say("评论失败: " + t); return; }
            form.msg.value = ""; Player.say("评论成功"); Player.comments(1); Player.figures();
        });
        return false;
    }
};
