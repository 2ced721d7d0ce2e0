// Stand-in for the maker's patch server (it can't be had), for the patch manager PTCHMGR2 (017's
// UnvPtchM) in tests and local runs. Plain Node, no packages. Routes, as PtchMgr12.INI names them:
//   POST /patches/available  Efin, PWD, <component>=<newest patch number held>, XX=<missing patch>:
//        "<" and the newer patches ("<component>/<name> <size>", comma-separated), or "<INVALID"
//   GET  /patches/files/<component>/<name>  a patch file
//   POST /patches/log  EFIN, FILENAME: a download, written to standard output
// Patches are files <folder>/<component>/<component>NN<number of 5 digits>.RTP (stubs/RTPatch's form).
// Listens on 127.0.0.1:8796 (PATCH_SERVER_PORT); folder PATCH_SERVER_DIR (default patches/ here);
// the account is PATCH_SERVER_EFIN / PATCH_SERVER_PWD (default 123456 / secret, as the sample INI).
'use strict';
const http = require('http');
const fs = require('fs');
const path = require('path');

const root = path.resolve(process.env.PATCH_SERVER_DIR || path.join(__dirname, 'patches'));
const efin = process.env.PATCH_SERVER_EFIN || '123456';
const password = process.env.PATCH_SERVER_PWD || 'secret';

const number = name => Number(name.substring(4, 9));
const patchesOf = comp => {
  const dir = path.join(root, comp);
  if (!/^\w+$/.test(comp) || !fs.existsSync(dir)) return [];
  const pattern = new RegExp('^' + comp + '\\w{2}\\d{5}\\.RTP$', 'i');
  return fs.readdirSync(dir).filter(n => pattern.test(n)).sort((a, b) => number(a) - number(b));
};
const entry = (comp, name) => comp + '/' + name + ' ' + fs.statSync(path.join(root, comp, name)).size;

function available(form) {
  if (form.get('Efin') !== efin || form.get('PWD') !== password) return '<INVALID';
  const list = [];
  for (const missing of form.getAll('XX')) {
    const comp = missing.substring(0, 2);
    if (patchesOf(comp).some(n => n.toUpperCase() === missing.toUpperCase())) list.push(entry(comp, missing));
  }
  for (const [comp, held] of form) {
    if (comp === 'Efin' || comp === 'PWD' || comp === 'XX') continue;
    for (const name of patchesOf(comp)) if (number(name) > Number(held)) list.push(entry(comp, name));
  }
  return '<' + list.join(',');
}

http.createServer((req, res) => {
  let body = '';
  req.on('data', d => body += d);
  req.on('end', () => {
    const url = decodeURIComponent(req.url.split('?')[0]);
    const send = (code, text) => { res.writeHead(code, { 'Content-Type': 'text/plain' }); res.end(text); };
    if (req.method === 'POST' && url === '/patches/available') return send(200, available(new URLSearchParams(body)));
    if (req.method === 'POST' && url === '/patches/log') {
      const form = new URLSearchParams(body);
      console.log(`downloaded ${form.get('FILENAME')} by ${form.get('EFIN')}`);
      return send(200, 'OK');
    }
    const file = url.startsWith('/patches/files/') && path.resolve(root, url.substring('/patches/files/'.length));
    if (req.method === 'GET' && file && file.startsWith(root + path.sep) && fs.existsSync(file)) {
      res.writeHead(200, { 'Content-Type': 'application/octet-stream' });
      return fs.createReadStream(file).pipe(res);
    }
    send(404, 'not found');
  });
}).listen(Number(process.env.PATCH_SERVER_PORT || 8796), '127.0.0.1');
