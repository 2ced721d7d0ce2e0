// Stand-in for the SFP portal web API (the real service can't be had), for tests and
// local runs. Serves every route ApiServices.ApiOperations (001) calls: POST <base>/<Member> with
// a JSON body, the user's token in "Authorization: Bearer". Keeps firms, users, tokens, client
// portals, employees, settings, notifications, exchanges, reports and e-pay history in memory,
// seeded from seed.json; hands out temporary S3 credentials for the s3rver stand-in.
// Plain Node, no packages. Listens on 127.0.0.1:61372 (SFP_API_PORT) ; seed file: SFP_API_SEED.
'use strict';
const http = require('http');
const crypto = require('crypto');
const fs = require('fs');
const path = require('path');

const seed = JSON.parse(fs.readFileSync(process.env.SFP_API_SEED || path.join(__dirname, 'seed.json'), 'utf8'));
const db = {
  firms: seed.firms, users: seed.users, clients: seed.clients, tokens: {},
  files: seed.files.map(f => Object.assign({ UploadDate: new Date().toISOString() }, f)),
  notifications: [], demographics: {}, amounts: {}, checklists: {}, epay: [], incoming: seed.incoming || [], outgoing: seed.outgoing || [],
  reports: [], outbox: [], kba: seed.kbaFailures || {}, emailTexts: seed.emailTexts || {}, nextId: 1000
};
const newId = () => ++db.nextId;
const now = () => new Date().toISOString();
const BAD_CHARS = /[\\\/:*?"<>|]/;

class Reply { constructor(code, body) { this.code = code; this.body = body; } }
const fail = (code, message) => { throw new Reply(code, { Status: 'Error', Message: message }); };
const status = (s, message) => ({ Status: s, Message: message || s });

const firmById = id => db.firms.find(f => f.ID === Number(id));
const firmByDomainOrAcct = v => db.firms.find(f => eq(f.DomainName, v) || String(f.AcctNum) === String(v));
const eq = (a, b) => String(a || '').toLowerCase() === String(b || '').toLowerCase();
const clientsOf = firm => db.clients.filter(c => c.FirmId === firm.ID);
const clientByName = (firm, name) => clientsOf(firm).find(c => eq(c.ClientPortalName, name));
const loginTaken = (login, exceptClient, exceptUser) => !!login &&
  (db.clients.some(c => c !== exceptClient && eq(c.UserName, login)) || db.users.some(u => u !== exceptUser && eq(u.LoginID, login)));
const clientPrefix = (firm, c) => 'firms/' + firm.DomainName + '/Users/Clients/' + c.ClientPortalName + '/';

// "\demofirm\Users\x\" , "/demofirm/Users/x/" and "firms/demofirm/Users/x/" all name firms/demofirm/Users/x/.
function normKey(p) {
  let k = String(p || '').replace(/\\/g, '/');
  if (k.toLowerCase().startsWith('firms/')) k = k.substring(5);
  if (!k.startsWith('/')) k = '/' + k;
  return 'firms' + k;
}
function log(firm, session, action, description, key, transType) {
  db.reports.push({ ID: newId(), FirmID: firm.ID, Name: session ? session.user.LoginID : '', Action: action, Transdate: now(),
    Filename: key ? path.posix.basename(key) : '', Filepath: key ? path.posix.dirname(key) + '/' : '', ActionLoginID: session ? session.user.LoginID : '',
    Description: description, TransType: transType || 'firm', SearchDate: now().substring(0, 10), S3Key: key || '' });
}
function mail(to, subject, html) { db.outbox.push({ To: to, Subject: subject, Html: html, Date: now() }); return true; }
function notify(firm, userId, type, text) {
  db.notifications.push({ ID: newId(), Text: text, Date: now(), Direction: 1, UserID: userId, NotificationType: type, FirmID: firm.ID, FirmLoginID: firm.ID, MetaID: 0 });
}
function tempCreds(firm, s3Path) {
  const key = normKey(s3Path);
  if (!key.startsWith('firms/' + firm.DomainName + '/') && !key.startsWith('firms/fillablepdfs/') && !key.startsWith('firms/webformlist/'))
    fail(403, 'The path is outside this firm.');
  const token = crypto.randomBytes(16).toString('hex');
  return { s3TempCredentials: [seed.s3.accessKeyId, seed.s3.secretAccessKey, token].join('||||'), s3bucket: seed.s3.bucket, awsaccesskeyid: seed.s3.accessKeyId };
}
function globalsFor(session, token) {
  return { oUserToken: { UserName: session.user.LoginID, token: token }, SelectedUserID: 0, SelectedClientPortalName: '',
    LoggedInUserDomainName: session.firm.DomainName, LoggedInUserFirmID: session.firm.ID, LoggedInUserUserName: session.user.LoginID };
}
function clientModel(c) {
  return { FirmId: c.FirmId, ID: c.ID, ClientPortalName: c.ClientPortalName, FirstName: c.FirstName, LastName: c.LastName, TaxPayerID: c.TaxPayerID,
    Email: c.Email, UserName: c.UserName, EncryptedSSN: c.EncryptedSSN, EmailSendNewAccount: 0, EmailSendNewOrganizer: 0,
    ExistingPortalName: c.ClientPortalName, ExistingLogin: c.UserName, BusinessEntity: c.BusinessEntity || '', LoginID: c.UserName, IsConnectUser: !!c.IsConnectUser };
}
function employeeModel(u) {
  return { Name: u.First + ' ' + u.Last, AccessLevelID: u.AccessLevelValue === 1 ? 'primary admin' : u.AccessLevelValue === 4 ? 'admin' : 'preparer', LoginID: u.LoginID, Email: u.Email, Activated: !!u.Activated,
    ID: u.ID, First: u.First, Last: u.Last, bShowAccess: true, bShowAccessEnabled: u.AccessLevelValue !== 1, AccessLevelValue: u.AccessLevelValue };
}
function folderEntries(prefix) {
  const key = normKey(prefix).replace(/\/?$/, '/');
  const out = [], seen = new Set();
  for (const f of db.files) {
    if (!f.S3Key.startsWith(key) || f.S3Key === key) continue;
    const rest = f.S3Key.substring(key.length), slash = rest.indexOf('/');
    if (slash >= 0) {
      const name = rest.substring(0, slash);
      if (!seen.has(name)) { seen.add(name); out.push({ Name: name, Type: 'folder', S3Key: key + name + '/', FilePathLocation: key }); }
    } else out.push({ Name: rest, Type: 'file', S3Key: f.S3Key, FilePathLocation: key, Size: String(f.Size || 0), UploadDate: f.UploadDate, DownloadDate: f.DownloadDate || null });
  }
  return out;
}
// A portal name must be given and hold none of \ / : * ? " < > |.
function newClient(firm, m) {
  if (!m.ClientPortalName || BAD_CHARS.test(m.ClientPortalName)) return status('ClientInvalidName', 'Invalid characters in the portal name.');
  if (clientByName(firm, m.ClientPortalName)) return status('PortalExists', 'This portal exists: ' + m.ClientPortalName);
  let login = m.UserName;
  if (login && loginTaken(login)) return status('LoginExists', 'This username is already in use.');
  if (!login) {
    const base = ((m.FirstName || '') + (m.LastName || '')).toLowerCase().replace(/[^a-z0-9]/g, '') || 'client';
    login = base; for (let n = 2; loginTaken(login); n++) login = base + n;
  }
  const c = { ID: newId(), FirmId: firm.ID, ClientPortalName: m.ClientPortalName, FirstName: m.FirstName, LastName: m.LastName, TaxPayerID: m.TaxPayerID,
    Email: m.Email, UserName: login, EncryptedSSN: m.EncryptedSSN, IsConnectUser: !!m.IsConnectUser };
  db.clients.push(c);
  db.files.push({ S3Key: clientPrefix(firm, c) + 'Documents from Preparer/', Size: 0, UploadDate: now() });
  let mailed = true;
  if (m.EmailSendNewAccount >= 0) mailed = !!c.Email && mail(c.Email, 'You Have a New Account with ' + firm.FirmName, db.emailTexts.newaccount || '');
  return Object.assign(status('Success', 'Portal created'), { client: c, mailed: mailed });
}

const open = { AuthenticateUser: true, FindSFPFirm: true };
const routes = {
  AuthenticateUser(b) {
    const firm = db.firms.find(f => String(f.AcctNum) === String(b.AccountNumber));
    if (!firm) fail(404, 'Account not found for this account number.');
    const user = db.users.find(u => eq(u.LoginID, b.UserName));
    if (!user || user.FirmID !== firm.ID) fail(403, 'Please use a valid preparer login for this firm.');
    if (user.Password !== b.Password) fail(401, 'The password is not correct.');
    const token = crypto.randomBytes(24).toString('hex');
    db.tokens[token] = { user: user, firm: firm };
    return globalsFor(db.tokens[token], token);
  },
  ValidateUserToken(b, s, token) {
    if (String(s.firm.AcctNum) !== String(b.AccountNumber)) fail(401, 'The token is not for this account.');
    return globalsFor(s, token);
  },
  ValidateConnection: () => 'connected',
  RemoveDDMPreparer(b, s, token) { delete db.tokens[token]; return 'Preparer removed'; },
  FindSFPFirm(b) { const f = db.firms.find(x => String(x.AcctNum) === String(b.AccountNumber)); return f ? f.DomainName : 'False'; },

  GetFirm(b, s) {
    const f = s.firm, m = {};
    for (const k of Object.keys(f)) if (!['ConnectFeatures', 'ESignTokens', 'EroPin', 'EmailSettings', 'NotificationSettings', 'TotalKB', 'MaxFileSizeKB'].includes(k)) m[k] = f[k];
    return m;
  },
  PostFirm(b, s) {
    for (const k of Object.keys(b)) if (b[k] !== null && !['ID', 'AcctNum', 'DomainName'].includes(k)) s.firm[k] = b[k];
    log(s.firm, s, 'Settings', 'Firm settings saved');
    return 'Settings saved';
  },
  GetFirmUsers: (b, s) => clientsOf(s.firm).map(c => ({ ID: c.ID, LoginID: c.UserName, Email: c.Email, FirmID: c.FirmId, First: c.FirstName, Last: c.LastName,
    SSNLast4: c.TaxPayerID, ClientPortalName: c.ClientPortalName, EncryptedSSN: c.EncryptedSSN })),
  GetAccountSettings(b, s) {
    const f = firmByDomainOrAcct(b.DomainName);
    if (!f || f !== s.firm) fail(404, 'No such firm.');
    return { FirmName: f.FirmName, LogoPath: f.LogoPath, PortalName: f.DomainName, chkShowOrganizer: !!f.ShowSendOrganizerEmail };
  },
  GetConnectFeatures: (b, s) => s.firm.ConnectFeatures,
  PostConnectFeatures(b, s) {
    if (Number(b.FirmId) !== s.firm.ID) fail(403, 'Not this firm.');
    s.firm.ConnectFeatures = b.Features; return s.firm.ConnectFeatures;
  },
  GetReportList: (b, s) => db.reports.filter(r => r.FirmID === s.firm.ID && (!b.View || eq(b.View, r.TransType))),

  CreateSFPClientPortalName(b, s) {
    const r = newClient(s.firm, b);
    const out = Object.assign({}, b, { ErrorText: r.Message, CreateStatus: r.Status === 'Success' ? 'Success' : r.Status === 'PortalExists' ? 'Duplicates' : 'Failed' });
    if (r.client) {
      out.UserName = r.client.UserName;
      log(s.firm, s, 'Create', 'Client portal created: ' + r.client.ClientPortalName, null, 'client');
      if (!r.mailed) { out.CreateStatus = 'PartialSuccess'; out.ErrorText = 'Portal created, but the new account e-mail was not sent: no e-mail address.'; }
    }
    return out;
  },
  PostSFPClient(b, s) {
    if (Number(b.FirmId) !== s.firm.ID) return status('NoFirmFound');
    const r = newClient(s.firm, b);
    if (r.Status === 'PortalExists') return status('NoClientEditMade', 'The client already exists.');
    return r.Status === 'Success' || r.Status === 'LoginExists' ? status(r.Status, r.Message) : status('Failed', r.Message);
  },
  PostClient(b, s) {
    const m = b.Client || {};
    const c = clientByName(s.firm, m.ExistingPortalName || m.ClientPortalName) || clientsOf(s.firm).find(x => x.ID === m.ID);
    if (!c) return status('NoFirmMatchFound', 'No client of this firm has that portal.');
    switch (String(b.Action || '').toLowerCase()) {
      case 'edit': {
        if (!m.ClientPortalName || BAD_CHARS.test(m.ClientPortalName)) return status('ClientInvalidName');
        const other = clientByName(s.firm, m.ClientPortalName);
        if (other && other !== c) return status('PortalExists');
        const login = m.UserName || m.LoginID || c.UserName;
        if (/\s/.test(login)) return status('ClientBadUsername');
        if (loginTaken(login, c)) return status('LoginExists');
        const oldPrefix = clientPrefix(s.firm, c);
        Object.assign(c, { ClientPortalName: m.ClientPortalName, FirstName: m.FirstName, LastName: m.LastName, TaxPayerID: m.TaxPayerID, Email: m.Email,
          UserName: login, EncryptedSSN: m.EncryptedSSN, IsConnectUser: !!m.IsConnectUser, BusinessEntity: m.BusinessEntity });
        const newPrefix = clientPrefix(s.firm, c);
        for (const f of db.files) if (f.S3Key.startsWith(oldPrefix)) f.S3Key = newPrefix + f.S3Key.substring(oldPrefix.length);
        if (b.Notify === 'y' && m.EmailSendNewAccount >= 0 && c.Email) mail(c.Email, 'Your account', (db.emailTexts.newaccount || '') + (b.MoreWords || ''));
        log(s.firm, s, 'Edit', 'Client edited: ' + c.ClientPortalName, null, 'client');
        return status('Success', 'Client portal saved');
      }
      case 'deletefiles':
        db.files = db.files.filter(f => !f.S3Key.startsWith(clientPrefix(s.firm, c)) || f.S3Key.endsWith('/'));
        return status('Success');
      case 'deleteclient':
        db.files = db.files.filter(f => !f.S3Key.startsWith(clientPrefix(s.firm, c)));
        db.clients = db.clients.filter(x => x !== c);
        log(s.firm, s, 'Delete', 'Client deleted: ' + c.ClientPortalName, null, 'client');
        return status('Success');
      case 'resetpw': case 'sendfilesemail': case 'sendorganizeremail':
        if (!c.Email) return status('Error', 'The client has no e-mail address.');
        mail(c.Email, b.Action, (db.emailTexts[b.Action] || '') + (b.MoreWords || ''));
        return status('Success');
      default: return status('Error', 'Unknown action: ' + b.Action);
    }
  },
  GetClient(b, s) { const c = clientByName(s.firm, b.ClientPortalName); if (!c) fail(404, 'No such client.'); return clientModel(c); },
  CheckForUser(b, s) { const c = clientByName(s.firm, b.ClientPortalName); return { ClientPortalName: c ? c.ClientPortalName : b.ClientPortalName, UserID: c ? c.ID : -1 }; },
  FindSFPClientPortalName(b, s) { const c = clientByName(s.firm, b.ClientPortalName); return c && c.FirmId === Number(b.FirmId) ? c.ClientPortalName : ''; },
  DoesUsernameExist: b => loginTaken(b.UserName),
  GetClientList: (b, s) => clientsOf(s.firm).map(c => ({ FolderName: c.ClientPortalName, FolderS3Key: clientPrefix(s.firm, c) })),
  GetClientListSetup: (b, s) => clientsOf(s.firm).map(c => ({ ClientPortalName: c.ClientPortalName, email: c.Email, ID: c.ID, First: c.FirstName, Last: c.LastName,
    LoginID: c.UserName, Pwd: '', IsConnectUser: !!c.IsConnectUser, SFPSite: 'https://' + s.firm.DomainName + '.fileportal.example', Accessed: false,
    Size: Math.round(db.files.filter(f => f.S3Key.startsWith(clientPrefix(s.firm, c))).reduce((t, f) => t + (f.Size || 0), 0) / 1024) })),
  SendResetPasswordEmail(b, s) { const c = clientByName(s.firm, b.ClientPortalName); if (!c || !c.Email) fail(404, 'No client e-mail for this portal.'); mail(c.Email, 'Reset password', ''); return 'Reset password email sent'; },
  SendOrganizerEmail(b, s) { const c = clientByName(s.firm, b.ClientPortalName); if (!c || !c.Email) fail(404, 'No client e-mail for this portal.'); mail(c.Email, 'Organizer', db.emailTexts.sendorganizeremail || ''); return 'Organizer email sent'; },
  SendNewFilesEmail(b, s) { const c = clientByName(s.firm, b.ClientPortalName); if (!c || !c.Email) fail(404, 'No client e-mail for this portal.'); mail(c.Email, 'New files', b.Html); return 'New files email sent'; },
  SendEmailToClient(b) { if (!b.Email) fail(400, 'No e-mail address.'); mail(b.Email, 'New document', b.Html); return 'Email sent'; },
  HasFailedKBA: b => (db.kba[String(b.SSN || '').replace(/\D/g, '')] || 0) >= 3,

  GetEmployeeListSetup: (b, s) => db.users.filter(u => u.FirmID === s.firm.ID).map(employeeModel),
  GetEmployee(b, s) { const u = db.users.find(x => x.ID === Number(b.ID) && x.FirmID === s.firm.ID); if (!u) fail(404, 'No such employee.'); return employeeModel(u); },
  PostEmployee(b, s) {
    const m = b.Employee || {};
    const u = db.users.find(x => x.ID === m.ID && x.FirmID === s.firm.ID);
    if (!u) return status('UpdateError', 'No such employee.');
    switch (String(b.Action || '').toLowerCase()) {
      case 'edit':
        if (!m.LoginID || /[^A-Za-z0-9._@-]/.test(m.LoginID)) return status('InvalidCharacters');
        if (loginTaken(m.LoginID, null, u)) return status('UserNameAlreadyExists');
        if (db.users.some(x => x !== u && eq(x.Email, m.Email))) return status('EmailAddressInUse');
        // The primary administrator's level can't be changed (030 disables its access box and posts no level).
        Object.assign(u, { LoginID: m.LoginID, Email: m.Email, First: m.First, Last: m.Last, AccessLevelValue: u.AccessLevelValue === 1 ? 1 : m.AccessLevelValue });
        return status('UpdateSuccess');
      case 'deleteemployee':
        db.users = db.users.filter(x => x !== u);
        for (const t of Object.keys(db.tokens)) if (db.tokens[t].user === u) delete db.tokens[t];
        return status('AddSuccess');
      case 'resetpw': case 'reactivateaccount': case 'sendorganizeremail':
        mail(u.Email, b.Action, ''); return status('AddSuccess');
      default: return status('UpdateError', 'Unknown action: ' + b.Action);
    }
  },
  CreateSFPEmployee(b, s) {
    if (!b.LoginID || /[^A-Za-z0-9._@-]/.test(b.LoginID)) return status('InvalidCharacters');
    if (loginTaken(b.LoginID)) return status('UserNameAlreadyExists');
    if (db.users.some(x => eq(x.Email, b.Email))) return status('EmailAddressInUse');
    const u = { ID: newId(), FirmID: s.firm.ID, LoginID: b.LoginID, Password: crypto.randomBytes(6).toString('hex'), Email: b.Email, First: b.First, Last: b.Last,
      AccessLevelValue: b.AccessLevelValue || 2, Activated: false };
    db.users.push(u);
    mail(u.Email, 'Activate your account', '');
    return status('AddSuccess');
  },

  GetAccountEmailSettings: (b, s) => s.firm.EmailSettings || {},
  GetAccountEmailSettingsDefault() {
    const t = '<p>Default text.</p>';
    return { NewClientInstruction: t, ExistingClientInstruction: t, Footer: t, Organizer: t, ExchangeClientIstructions: t, NewClientInstructionConnect: t,
      ExistingClientInstructionConnect: t, ProfileConnect: t, OrganizerConnect: t };
  },
  PostAccountEmailSettings(b, s) {
    s.firm.EmailSettings = s.firm.EmailSettings || {};
    for (const k of Object.keys(b)) if (b[k] !== null && k !== 'DomainName' && k !== 'UpdateItem') s.firm.EmailSettings[k] = b[k];
    return s.firm.EmailSettings;
  },
  GetAccountEmailNotificationSettings(b, s) {
    const f = s.firm;
    return Object.assign({ UseLogo: false, SendNotificationEmails: !!f.SendNotificationEmails, SendNotificationEmailsToPreparer: false, OnlyNotifyFirstTimeOnDL: false,
      ShowEmailToClientOnUL: false, LowStorageWarning: 0, CustomFromEmail: '', ClientActionNotificationEmail: '' }, f.NotificationSettings || {}, { DomainName: f.DomainName });
  },
  PostAccountEmailNotificationSettings(b, s) {
    s.firm.NotificationSettings = Object.assign({}, b); delete s.firm.NotificationSettings.DomainName;
    return routes.GetAccountEmailNotificationSettings(b, s);
  },
  GetClientEmailText(b) { const t = db.emailTexts[String(b.Header || '').toLowerCase()]; if (t === undefined) fail(404, 'No e-mail text for ' + b.Header); return t; },

  GetNotifications(b, s) {
    const list = db.notifications.filter(n => n.FirmID === s.firm.ID && (!eq(b.By, 'userid') || n.FirmLoginID === Number(b.ID)));
    return { NotificationList: list, NotificationList2: [] };
  },
  RemoveNotifications(b, s) {
    const ids = eq(b.Which, 'all') ? null : String(b.Which).split('|').filter(x => x).map(Number);
    const before = db.notifications.length;
    db.notifications = db.notifications.filter(n => !(n.FirmID === s.firm.ID && n.UserID === Number(b.UserID) && (!ids || ids.includes(n.ID))));
    return String(before - db.notifications.length);
  },
  PostSignatureDocumentUploadNotification(b, s) { notify(s.firm, Number(b.UserID), 2, 'A document to sign was uploaded.'); return 'OK'; },

  GetDemographics(b) { const d = db.demographics[b.UserID]; if (!d) fail(404, 'No profile.'); return d; },
  PostDemographics(b, s) {
    const d = b.Demographics; db.demographics[String(d.UserID)] = d;
    const a = db.amounts[String(d.UserID)] || (db.amounts[String(d.UserID)] = { UserID: d.UserID, AmountDue: 0, DataVerified: false, FromTS: 0, PayStatus: 0 });
    a.DataVerified = !!d.DataVerified; a.FromTS = d.FromTS;
    if (b.Notify === 'y') notify(s.firm, d.UserID, 1, 'Profile data was sent.');
    return d;
  },
  RemoveProfile(b) { const d = db.demographics[b.UserID]; delete db.demographics[b.UserID]; return String(d ? d.FromTS : 0); },
  GetAmount: b => db.amounts[String(b.UserID)] || { UserID: Number(b.UserID), AmountDue: 0, DataVerified: false, FromTS: 0, PayStatus: 0 },
  PostAmount(b, s) {
    const a = b.Amount; db.amounts[String(a.UserID)] = a;
    if (b.Notify === 'y') notify(s.firm, a.UserID, 3, 'A bill was sent.');
    return '1';
  },
  PostCheckListUpload(b, s) { db.checklists[b.S3StorageKey || ''] = b; return b; },
  ValidateEpayAccount: () => 'none: this account is not set up with e-Pay',
  PostEpayHistory(b, s) { const e = Object.assign({}, b, { ID: newId(), FirmId: s.firm.ID }); db.epay.push(e); return e; },
  PostUpdateEpayHistory(b, s) {
    const e = db.epay.find(x => x.ID === b.ID && x.FirmId === s.firm.ID);
    if (!e) fail(404, 'No such bill.');
    Object.assign(e, b); return e;
  },
  GetEpayHistoryList: (b, s) => db.epay.filter(e => e.FirmId === s.firm.ID && (eq(b.action, 'firmusers') || e.UserID === b.UserID))
    .map(e => Object.assign({}, e, { EPayStatus: ['Not Sent', 'Sent', 'Paid', 'Cancelled'][e.EPayStatusValue] || '' })),
  GetEpayHistoryLastBillSent(b, s) {
    const list = db.epay.filter(e => e.FirmId === s.firm.ID && e.UserID === b.UserID);
    if (!list.length) fail(404, 'No bill sent.');
    return list[list.length - 1];
  },
  ResendBillNotification(b, s) { notify(s.firm, b.UserID, 3, 'Bill notification resent.'); return 'Notification sent'; },
  // eSign tokens are bought; the stand-in sells none, so a debit beyond the balance is refused.
  DebitSignableFormsToken(b, s) {
    const f = db.firms.find(x => String(x.AcctNum) === String(b.AccountNumber));
    if (!f || f.EroPin !== b.Pin) return 'INVALID LOGIN';
    if (b.Amount > (f.ESignTokens || 0)) return 'PURCHASE EXCEEDS AVAILABLE';
    f.ESignTokens -= b.Amount; return 'OK';
  },

  GetIncomingExchange(b, s) {
    if (b.APIAction === 6) return [{ PreplistLoginIDs: db.users.filter(u => u.FirmID === s.firm.ID).map(u => u.LoginID) }];
    return db.incoming.filter(x => x.FirmID === s.firm.ID).map(x => Object.assign({}, x, { files: undefined, TotalFiles: x.files.length }));
  },
  GetIncomingExchangeFiles(b, s) { const x = db.incoming.find(e => e.ID === Number(b.ID) && e.FirmID === s.firm.ID); if (!x) fail(404, 'No such exchange.'); return x.files; },
  PostIncomingExchange(b, s) {
    const list = db.incoming.filter(e => e.FirmID === s.firm.ID);
    const metaIds = String(b.FileIDList || '').split('|').filter(x => x).map(Number);
    switch (b.APIAction) {
      case 3: { const x = list.find(e => e.ID === b.ID); if (!x) return status('Error', 'No such exchange.'); db.incoming = db.incoming.filter(e => e !== x); return status('APISuccess'); }
      case 4: for (const x of list) x.files = x.files.filter(f => !metaIds.includes(f.MetaID)); return status('APISuccess');
      case 5: for (const x of list) for (const f of x.files) if (metaIds.includes(f.MetaID) || x.ID === b.ID) { f.DownloadDate = now(); x.Status = 'Downloaded'; } return status('APISuccess');
      default: return status('Error', 'Unknown action.');
    }
  },
  GetOutgoingExchange: (b, s) => db.outgoing.filter(x => x.FirmID === s.firm.ID).map(x => Object.assign({}, x, { files: undefined, TotalFiles: x.files.length })),
  GetOutgoingExchangeFiles(b, s) { const x = db.outgoing.find(e => e.ID === Number(b.ID) && e.FirmID === s.firm.ID); if (!x) fail(404, 'No such exchange.'); return x.files; },
  PostOutgoingExchange(b, s) {
    const x = db.outgoing.find(e => e.ID === b.ID && e.FirmID === s.firm.ID);
    if (!x) return status('Error', 'No such exchange.');
    switch (b.APIAction) {
      case 3: db.outgoing = db.outgoing.filter(e => e !== x); break;
      case 4: x.ExpirationDate = b.ExpirationDate; for (const f of x.files) f.ExpirationDate = b.ExpirationDate; break;
      case 5: x.LastNotifiedDate = now(); mail(x.RecipientEmails, 'Files for you', x.ClientMessage || ''); break;
      default: return status('Error', 'Unknown action.');
    }
    return status('NoChange');
  },

  CreateOutgoingExchange(b, s) {
    const dir = normKey(b.path).replace(/\/?$/, '/');
    if (!dir.startsWith('firms/' + s.firm.DomainName + '/Exchange/Outgoing/' + b.newGuidFolder + '/')) fail(403, 'The path is outside this exchange.');
    let x = db.outgoing.find(e => e.FirmID === s.firm.ID && e.FolderPath === dir);
    if (!x) {
      x = { ID: newId(), FirmID: s.firm.ID, CreatedBy: s.user.LoginID, RecipientName: b.NameTo, RecipientEmails: b.EmailToList, UploadDate: now(),
        ExpirationDate: b.ExpireDate, Status: 'Pending Download', Size: 0, DownloadCode: crypto.randomBytes(4).toString('hex').toUpperCase(),
        ClientIdentifier: 0, ClientMessage: b.Message, LastFour: b.LastFour, FolderPath: dir, files: [] };
      db.outgoing.push(x);
    }
    x.files.push({ FileName: b.filename, MetaID: newId(), Size: b.filesize, FilePathLocation: dir, OutgoingFileExchangeID: x.ID, ExpirationDate: x.ExpirationDate });
    x.Size += Math.ceil((b.filesize || 0) / 1024);
    if (b.SendEmail) mail(x.RecipientEmails, 'Files for you', x.ClientMessage || '');
    return 'OK';
  },
  GetTempCredentials: (b, s) => tempCreds(s.firm, b.S3Path),
  GetTempCredentialsFillable: (b, s) => tempCreds(s.firm, b.S3Path),
  GetTwelveHourTempCredentials: (b, s) => tempCreds(s.firm, b.S3Path),
  GetS3BucketName: () => seed.s3.bucket,
  GetFirmStorageInfo(b, s) {
    const used = Math.ceil(db.files.filter(f => f.S3Key.startsWith('firms/' + s.firm.DomainName + '/')).reduce((t, f) => t + (f.Size || 0), 0) / 1024);
    return { TotalKB: s.firm.TotalKB, UsedKB: used, RemainingKB: s.firm.TotalKB - used, MaxFileSizeKB: s.firm.MaxFileSizeKB };
  },
  // Uploaded files are recorded here; an upload to a portal whose client has no e-mail, with the
  // e-mail asked for, is kept but answered with "Email Error".
  S3UploadMetaData(b, s) { return uploadMeta(b, s, 5); },
  S3UploadMetaDataOrganizer(b, s) { return uploadMeta(b, s, 6); },
  S3DownloadMetaData(b, s) {
    const key = normKey(b.path).replace(/\/?$/, '/') + b.filename;
    const f = db.files.find(x => x.S3Key === key) || db.incoming.concat(db.outgoing).reduce((a, x) => a.concat(x.files), [])
      .find(x => normKey(x.FilePathLocation).replace(/\/?$/, '/') + x.FileName === key);
    if (!f) fail(404, 'No such file.');
    f.DownloadDate = now(); log(s.firm, s, 'Download', 'File downloaded', key, 'client');
    return 'OK';
  },
  S3DeleteFile(b, s) {
    const key = normKey(b.Metapath).replace(/\/?$/, '/');
    const full = key.endsWith('/' + b.Currentfilename + '/') ? key.slice(0, -1) : key + b.Currentfilename;
    const before = db.files.length;
    db.files = db.files.filter(x => x.S3Key !== full);
    if (db.files.length === before) fail(404, 'No such file.');
    log(s.firm, s, 'Delete', 'File deleted', full, 'firm');
    return 'OK';
  },
  DoesS3KeyExist: b => db.files.some(f => f.S3Key === normKey(b.S3Key) || f.S3Key === b.S3Key),
  GetFolderList: b => folderEntries(b.S3Key),
  // Like a bucket listing, each list starts with its folder itself (Name equal to S3Key).
  GetFillablePdfsList: () => [{ Name: 'fillablepdfs/', S3Key: 'fillablepdfs/', Type: 'folder', Size: '0' }].concat(db.files.filter(f => f.S3Key.startsWith('fillablepdfs/')).map(f => ({ Name: path.posix.basename(f.S3Key), S3Key: f.S3Key, Type: 'file', Size: String(f.Size) }))),
  GetWebFormList: () => [{ Name: 'webformlist/', S3Key: 'webformlist/', Type: 'folder', Size: '0' }].concat(db.files.filter(f => f.S3Key.startsWith('webformlist/')).map(f => ({ Name: path.posix.basename(f.S3Key), S3Key: f.S3Key, Type: 'file', Size: String(f.Size) }))),
  GetHtmlForm(b) { const f = db.files.find(x => x.S3Key === b.S3Key && x.Html); if (!f) fail(404, 'No such form.'); return f.Html; },
  CopyFillablePdfsByYear(b, s) {
    if (!s.firm.ConnectFeatures.Questionnaires) fail(403, 'Questionnaires are disabled for this firm.');
    for (const form of b.Forms || []) {
      const src = db.files.find(x => x.S3Key === form.S3KeyFillable);
      if (!src) fail(404, 'No such form: ' + form.S3KeyFillable);
      const dest = normKey(form.S3KeyFillableClient.replace('/AFF/webforms/', '/AFF/webforms/' + b.TaxYear + '/'));
      db.files = db.files.filter(x => x.S3Key !== dest);
      db.files.push(Object.assign({}, src, { S3Key: dest, UploadDate: now() }));
    }
    return 'Files sent successfully';
  }
};
function uploadMeta(b, s, type) {
  const dir = normKey(b.path).replace(/\/?$/, '/');
  if (!dir.startsWith('firms/' + s.firm.DomainName + '/')) fail(403, 'The path is outside this firm.');
  const key = dir + b.filename;
  db.files = db.files.filter(x => x.S3Key !== key);
  db.files.push({ S3Key: key, Size: b.filesize, UploadDate: now(), LoginID: s.user.LoginID });
  log(s.firm, s, 'Upload', 'File uploaded', key, 'client');
  const c = clientsOf(s.firm).find(x => dir.startsWith(clientPrefix(s.firm, x)));
  if (c) notify(s.firm, c.ID, type, 'New file: ' + b.filename);
  if (b.DontSendUploadEmail || !c) return 'OK';
  return c.Email && mail(c.Email, 'New files', b.emailtext || '') ? 'OK' : 'File saved. Email Error: the client has no e-mail address.';
}

const server = http.createServer((req, res) => {
  let raw = '';
  req.on('data', d => { raw += d; });
  req.on('end', () => {
    let reply;
    try {
      const member = req.url.split('?')[0].split('/').filter(x => x).pop() || '';
      const handler = Object.prototype.hasOwnProperty.call(routes, member) ? routes[member] : null;
      if (req.method !== 'POST' || !handler) fail(404, 'No such route: ' + req.method + ' ' + req.url);
      const body = raw ? JSON.parse(raw) : {};
      const token = String(req.headers.authorization || '').replace(/^Bearer\s+/i, '');
      const session = db.tokens[token];
      if (!open[member] && !session) fail(401, 'You need to be logged in.');
      reply = new Reply(200, handler(body, session, token));
    } catch (e) {
      reply = e instanceof Reply ? e : new Reply(e instanceof SyntaxError ? 400 : 500, { Status: 'Error', Message: String(e.message || e) });
    }
    const text = JSON.stringify(reply.body === undefined ? null : reply.body);
    res.writeHead(reply.code, { 'Content-Type': 'application/json; charset=utf-8', 'Content-Length': Buffer.byteLength(text) });
    res.end(text);
  });
});
const port = Number(process.env.SFP_API_PORT || 61372);
server.listen(port, '127.0.0.1', () => console.log('SFP portal stand-in on http://127.0.0.1:' + port + '/api/'));
