// Zenvanex.FrameNav.js: navigation of the back-office frameset (FrameTop, FrameLeft, FrameMain, FrameBotton).
function FrameNav(url, frame) {
    var f = window.parent.frames[frame || 'FrameMain'];
    if (f) { f.location.href = url; } else { window.location.href = url; }
    return false;
}
