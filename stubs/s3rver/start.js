// Stand-in for Amazon S3: starts the npm package s3rver on 127.0.0.1 and creates the buckets
// the ObroLin library uses. The AWS SDK reaches it through AWS_ENDPOINT_URL_S3=http://127.0.0.1:PORT
// with any session credentials whose access key is S3RVER ("S3RVER||||S3RVER||||token").
//   S3RVER_PORT     port (default 4569)
//   S3RVER_DIR      where the objects are kept (default: a folder in the temp directory)
//   S3RVER_BUCKETS  comma-separated bucket names (default: securefilepro,securefilepro-dev)
'use strict';

const os = require('os');
const path = require('path');
const S3rver = require('s3rver');
const S3Error = require('s3rver/lib/models/error');
const { Transform } = require('stream');

const port = Number(process.env.S3RVER_PORT || 4569);
const directory = process.env.S3RVER_DIR || path.join(os.tmpdir(), 's3rver-data');
const buckets = (process.env.S3RVER_BUCKETS || 'securefilepro,securefilepro-dev')
  .split(',').map(b => b.trim()).filter(Boolean);

const server = new S3rver({
  address: '127.0.0.1',
  port,
  directory,
  silent: true,
  configureBuckets: buckets.map(name => ({ name })),
});

// With a delimiter, s3rver's own listing skips the folders two or more levels below the prefix,
// so keys there give no common prefix; S3 gives one. Listings with a delimiter are therefore
// made here from the full listing under the prefix.
const storeListObjects = server.store.listObjects.bind(server.store);
server.store.listObjects = async (bucket, options) => {
  const { delimiter, prefix = '', startAfter = '', maxKeys = Infinity } = options;
  if (!delimiter) return storeListObjects(bucket, options);
  const all = await storeListObjects(bucket, { prefix, startAfter });
  const objects = [];
  const commonPrefixes = [];
  let isTruncated = false;
  for (const object of all.objects.sort((a, b) => (a.key < b.key ? -1 : a.key > b.key ? 1 : 0))) {
    const at = object.key.indexOf(delimiter, prefix.length);
    const common = at === -1 ? null : object.key.slice(0, at + delimiter.length);
    if (common && (common === commonPrefixes[commonPrefixes.length - 1] || common === startAfter)) continue;
    if (objects.length + commonPrefixes.length >= maxKeys) { isTruncated = true; break; }
    if (common) commonPrefixes.push(common);
    else objects.push(object);
  }
  return { objects, commonPrefixes, isTruncated };
};

// s3rver has no ListObjectVersions. Its buckets are unversioned, and S3 lists each object of an
// unversioned bucket as its single version, with VersionId "null". Placed just before s3rver's
// router so that the XML encoding of the body is s3rver's own.
async function listVersions(ctx, next) {
  const match = /^\/([^/]+)\/?$/.exec(ctx.path);
  if (ctx.method !== 'GET' || !match || !('versions' in ctx.query)) return next();
  const bucket = match[1];
  if (!(await ctx.store.getBucket(bucket))) {
    throw new S3Error('NoSuchBucket', 'The specified bucket does not exist', { BucketName: bucket });
  }
  const prefix = ctx.query['prefix'] || '';
  const keyMarker = ctx.query['key-marker'] || '';
  const maxKeys = Math.min(1000, Number(ctx.query['max-keys'] || 1000));
  const result = await ctx.store.listObjects(bucket, { prefix, startAfter: keyMarker, maxKeys });
  const last = result.objects[result.objects.length - 1];
  ctx.body = {
    ListVersionsResult: {
      '@': { xmlns: 'http://s3.amazonaws.com/doc/2006-03-01/' },
      Name: bucket,
      Prefix: prefix,
      KeyMarker: keyMarker,
      VersionIdMarker: ctx.query['version-id-marker'] || '',
      NextKeyMarker: result.isTruncated && last ? last.key : undefined,
      NextVersionIdMarker: result.isTruncated && last ? 'null' : undefined,
      MaxKeys: maxKeys,
      IsTruncated: result.isTruncated || false,
      Version: result.objects.map(o => ({
        Key: o.key,
        VersionId: 'null',
        IsLatest: true,
        LastModified: o.lastModifiedDate.toISOString(),
        ETag: o.metadata['etag'],
        Size: o.size,
        StorageClass: 'STANDARD',
      })),
    },
  };
}

// The .NET SDK sends object bodies over plain HTTP in the aws-chunked encoding
// ("<hex size>;chunk-signature=<sig>\r\n<data>\r\n" ..., ending with a 0-size chunk), which S3
// decodes and s3rver stores as it comes. The body is decoded here before s3rver reads it.
function awsChunkedDecoder() {
  let buffer = Buffer.alloc(0);
  let state = 'header';
  let remaining = 0;
  return new Transform({
    transform(data, encoding, callback) {
      buffer = Buffer.concat([buffer, data]);
      for (;;) {
        if (state === 'header') {
          const eol = buffer.indexOf('\r\n');
          if (eol < 0) break;
          remaining = parseInt(buffer.slice(0, eol).toString().split(';')[0], 16) || 0;
          buffer = buffer.slice(eol + 2);
          state = remaining > 0 ? 'data' : 'done';
        } else if (state === 'data') {
          if (buffer.length === 0) break;
          const take = Math.min(remaining, buffer.length);
          this.push(buffer.slice(0, take));
          buffer = buffer.slice(take);
          remaining -= take;
          if (remaining === 0) state = 'crlf';
        } else if (state === 'crlf') {
          if (buffer.length < 2) break;
          buffer = buffer.slice(2);
          state = 'header';
        } else {
          buffer = Buffer.alloc(0); // trailers after the last chunk
          break;
        }
      }
      callback();
    },
  });
}

async function decodeAwsChunked(ctx, next) {
  const sha = ctx.get('x-amz-content-sha256');
  if (sha.startsWith('STREAMING-') || /aws-chunked/.test(ctx.get('content-encoding'))) {
    ctx.req = ctx.req.pipe(awsChunkedDecoder());
    if (ctx.get('x-amz-decoded-content-length')) {
      ctx.headers['content-length'] = ctx.get('x-amz-decoded-content-length');
    }
    const encoding = ctx.get('content-encoding').split(',').map(e => e.trim())
      .filter(e => e && e !== 'aws-chunked').join(',');
    if (encoding) ctx.headers['content-encoding'] = encoding;
    else delete ctx.headers['content-encoding'];
  }
  return next();
}

// S3 URL-decodes the whole x-amz-copy-source header; s3rver decodes it with decodeURI, which
// leaves characters such as "," encoded. The header is handed on in the form decodeURI undoes.
async function decodeCopySource(ctx, next) {
  const source = ctx.headers['x-amz-copy-source'];
  if (source) ctx.headers['x-amz-copy-source'] = encodeURI(decodeURIComponent(source));
  return next();
}

server.middleware.splice(server.middleware.length - 1, 0, listVersions, decodeAwsChunked, decodeCopySource);

server.run().then(
  ({ address, port: bound }) => console.log(`s3rver listening on http://${address}:${bound} (data in ${directory}; buckets ${buckets.join(', ')})`),
  err => { console.error(err); process.exit(1); },
);

for (const signal of ['SIGINT', 'SIGTERM']) {
  process.on(signal, () => server.close(() => process.exit(0)));
}
