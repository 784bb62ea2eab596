// Stand-in for the website builder's menu runtime, which its exported pages include and which is
// not in the repository: LMSimpleMenuBuilder puts a menu instance's template (the flat lists
// and the style sheet of <instance>.simplemnu.js) into the object's div, LMSimpleMenuCool opens
// the sub-lists on hover with the configured orientation, animation and docking.
function LMSimpleMenuBuilder(id, html, css) {
    var div = document.getElementById(id);
    if (!div) return;
    var holder = document.createElement('div');
    holder.innerHTML = css.replace(/@ObjectName@/g, id);
    while (holder.firstChild) document.head.appendChild(holder.firstChild);
    div.innerHTML = html.replace(/@ObjectName@/g, id);
    // Each sub-list stays in the div (the first list hides what overflows it) and belongs to the
    // item whose data-index is its data-listitem-parent.
    var lists = div.querySelectorAll('ul[data-listitem-parent]');
    for (var i = 0; i < lists.length; i++) {
        lists[i].lmOwner = div.querySelector("li[data-index='" + lists[i].getAttribute('data-listitem-parent') + "']");
        lists[i].style.display = 'none';
    }
    var links = div.querySelectorAll('a[data-branch]');
    for (var j = 0; j < links.length; j++) {
        var code = links[j].getAttribute('data-branch');
        if (code) links[j].onclick = new Function(code);
    }
}

function LMSimpleMenuCool(id, options) {
    var div = document.getElementById(id);
    if (!div) return null;
    var lists = div.querySelectorAll('ul[data-listitem-parent]');
    function show(ul) {
        if (ul.style.display === 'block') return;
        var li = ul.lmOwner.getBoundingClientRect(), box = div.getBoundingClientRect();
        ul.style.display = 'block';
        ul.style.zIndex = 1000;
        // The first sub-level opens below a horizontal bar, every other one beside its item.
        var below = ul.lmOwner.classList.contains('level0') && options.orientation === 'horizontal';
        ul.style.left = (below ? li.left : li.right) - box.left + 'px';
        ul.style.top = (below ? li.bottom : li.top) - box.top + 'px';
        if (options.animation === 'fade') { ul.style.transition = 'opacity 0.3s'; ul.style.opacity = 0; setTimeout(function () { ul.style.opacity = 1; }, 10); }
        else if (options.animation === 'reveal') { ul.style.transition = 'clip-path 0.3s'; ul.style.clipPath = 'inset(0 0 100% 0)'; setTimeout(function () { ul.style.clipPath = 'inset(0 0 0 0)'; }, 10); }
        else if (options.animation === '3danimation') {
            ul.classList.add('lm3dactive');
            ul.style.display = 'block';
            setTimeout(function () { for (var k = 0; k < ul.children.length; k++) ul.children[k].classList.add('swing-in'); }, 10);
        }
    }
    function hide(ul) {
        ul.style.display = 'none';
        for (var k = 0; k < ul.children.length; k++) ul.children[k].classList.remove('swing-in');
    }
    // A list stays open while the pointer is on its item, on the list or on a list it opened.
    for (var i = 0; i < lists.length; i++) {
        (function (ul) {
            var timer = null;
            function enter() { clearTimeout(timer); for (var p = ul; p; p = p.lmOwner && p.lmOwner.parentNode.lmOwner ? p.lmOwner.parentNode : null) p.lmKeep && p.lmKeep(); show(ul); }
            function leave() { timer = setTimeout(function () { hide(ul); }, 250); }
            ul.lmKeep = function () { clearTimeout(timer); };
            ul.lmOwner.addEventListener('mouseenter', enter);
            ul.lmOwner.addEventListener('mouseleave', leave);
            ul.addEventListener('mouseenter', enter);
            ul.addEventListener('mouseleave', leave);
        })(lists[i]);
    }
    if (options.autodocked) {
        var top = div.offsetTop;
        window.addEventListener('scroll', function () {
            div.style.position = window.pageYOffset > top ? 'fixed' : 'absolute';
            div.style.top = window.pageYOffset > top ? '0px' : top + 'px';
        });
    }
    return { element: div, options: options };
}
