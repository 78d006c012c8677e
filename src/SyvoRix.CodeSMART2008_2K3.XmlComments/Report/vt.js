// The navigation tree of a comment report's project page (CWP0.HTM). A namespace header opens or closes the
// block of its children (the element it is handed); its icon shows plus when closed and minus when open.
function InitElements() {
    var icons = document.getElementsByName("sysTimerIcon");
    for (var i = 0; i < icons.length; i++) {
        icons[i].src = icons[i].src.replace("plus.jpg", "minus.jpg");
        icons[i].style.display = "inline";
    }
}

function gvResolveX2(children, icon, path) {
    if (typeof children === "string")
        children = document.getElementById(children);
    var open = children.style.display === "none";
    children.style.display = open ? "block" : "none";
    var header = children.previousElementSibling;
    icon = header ? header.getElementsByTagName("IMG")[0] : icon;
    if (icon)
        icon.src = path + (open ? "minus.jpg" : "plus.jpg");
}
