// 画面フォーム上のボタン（サイト内へのリンク）へのクリックを "ラベル,URL" として hdnSetData に入れ、
// 隠しボタン btnClick でポストバックする。サーバ側の btnClick_Click がログを書いて遷移する。
document.addEventListener('click', function (e) {
    var a = e.target.closest ? e.target.closest('a[href]') : null;
    var data = document.getElementById('hdnSetData'), btn = document.getElementById('btnClick');
    if (!a || !data || !btn) return;
    var url = a.getAttribute('href');
    if (/^([a-z]+:|\/\/)/i.test(url)) return; // 絶対URLやjavascript:はそのまま
    e.preventDefault();
    data.value = a.textContent.replace(/\s+/g, ' ').trim() + ',' + url;
    btn.click();
});
