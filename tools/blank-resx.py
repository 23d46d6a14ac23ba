#!/usr/bin/env python3
"""Writes a .resx with blank placeholders for the resources a form's designer code reads.

Usage: python3 tools/blank-resx.py FILE [FILE...]
       FILE: the source file(s) of one or more forms or controls (X.vb, X.Designer.vb, X.cs).

For each `Dim resources As [...ResourceManager =] New ...ResourceManager(GetType(C))` (or the C# form) found,
the names read through that variable (`resources.GetObject("...")`, `resources.GetString("...")`) get one
blank entry each, of the type the code casts them to:
  Icon -> a 16x16 transparent icon; Image/Bitmap -> a 16x16 transparent PNG bitmap;
  ImageListStreamer -> an empty image list stream; GetString -> an empty string;
  anything else (no cast, AxHost.State, ...) -> null (ResXNullRef), which the designer code assigns as is.
The file is C.resx beside the file C.vb/C.cs that declares C (else beside the file holding the
ResourceManager), so that the SDK's DependentUpon convention names the embedded resource
<namespace of C>.C.resources, which is what ResourceManager(GetType(C)) asks for.
A .resx that this script did not write is left alone. The build needs build/Resources.props
(preserialized resources), imported by Directory.Build.props.
"""
import base64
import os
import re
import struct
import sys
import zlib

MARK = 'Blank placeholders written by tools/blank-resx.py'
DRAWING = 'System.Drawing, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a'
FORMS = 'System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089'


def blank_png(size=16):
    rows = b''.join(b'\x00' + b'\x00\x00\x00\x00' * size for _ in range(size))

    def chunk(kind, data):
        return struct.pack('>I', len(data)) + kind + data + struct.pack('>I', zlib.crc32(kind + data) & 0xffffffff)
    return (b'\x89PNG\r\n\x1a\n' + chunk(b'IHDR', struct.pack('>IIBBBBB', size, size, 8, 6, 0, 0, 0))
            + chunk(b'IDAT', zlib.compress(rows)) + chunk(b'IEND', b''))


def blank_ico(size=16):
    # One 32-bit image: BITMAPINFOHEADER (height doubled), transparent pixels, AND mask all set.
    pixels = b'\x00' * (4 * size * size)
    mask = b'\xff' * (((size + 31) // 32) * 4 * size)
    dib = struct.pack('<IiiHHIIiiII', 40, size, 2 * size, 1, 32, 0, len(pixels) + len(mask), 0, 0, 0, 0) + pixels + mask
    return struct.pack('<HHH', 0, 1, 1) + struct.pack('<BBBBHHII', size, size, 0, 0, 1, 32, len(dib), 22) + dib


# A BinaryFormatter stream of System.Windows.Forms.ImageListStreamer whose "Data" is an empty byte array:
# Mono's ImageListStreamer reads it as a stream of no images (made under Mono by serializing an ISerializable
# that names that type and adds Data = new byte[0]).
EMPTY_IMAGELIST = ('AAEAAAD/////AQAAAAAAAAAMAgAAAFdTeXN0ZW0uV2luZG93cy5Gb3JtcywgVmVyc2lvbj00LjAuMC4wLCBDdWx0dXJlPW5ldXRy'
                   'YWwsIFB1YmxpY0tleVRva2VuPWI3N2E1YzU2MTkzNGUwODkFAQAAACZTeXN0ZW0uV2luZG93cy5Gb3Jtcy5JbWFnZUxpc3RTdHJl'
                   'YW1lcgEAAAAERGF0YQcCAgAAAAkDAAAADwMAAAAAAAAAAgs=')

HEADER = '''<?xml version="1.0" encoding="utf-8"?>
<root>
  <!-- %s -->
  <resheader name="resmimetype">
    <value>text/microsoft-resx</value>
  </resheader>
  <resheader name="version">
    <value>2.0</value>
  </resheader>
  <resheader name="reader">
    <value>System.Resources.ResXResourceReader, %s</value>
  </resheader>
  <resheader name="writer">
    <value>System.Resources.ResXResourceWriter, %s</value>
  </resheader>
''' % (MARK, FORMS, FORMS)

DECLARATION = re.compile(
    r'(?:Dim\s+(\w+)\s+As\s+(?:[\w.]*ResourceManager\s*=\s*)?New\s+[\w.]*ResourceManager\s*\(\s*GetType\s*\(\s*([\w.]+)\s*\)'
    r'|(\w+)\s*=\s*new\s+[\w.]*ResourceManager\s*\(\s*typeof\s*\(\s*([\w.]+)\s*\))', re.I)
TYPE_DECL = re.compile(r'^\s*(?:(?:public|private|friend|internal|protected|partial|sealed|abstract|static|'
                       r'notinheritable|mustinherit)\s+)*(?:class|module|struct|structure)\s+(\w+)', re.I | re.M)


def entry_xml(name, kind):
    name = name.replace('&', '&amp;').replace('"', '&quot;').replace('<', '&lt;')
    if kind == 'string':
        return '  <data name="%s" xml:space="preserve">\n    <value />\n  </data>\n' % name
    if kind == 'null':
        return '  <data name="%s" type="System.Resources.ResXNullRef, %s">\n    <value />\n  </data>\n' % (name, FORMS)
    if kind == 'imagelist':
        return ('  <data name="%s" mimetype="application/x-microsoft.net.object.binary.base64">\n'
                '    <value>%s</value>\n  </data>\n' % (name, EMPTY_IMAGELIST))
    data, typename = (blank_ico(), 'System.Drawing.Icon') if kind == 'icon' else (blank_png(), 'System.Drawing.Bitmap')
    return ('  <data name="%s" type="%s, %s" mimetype="application/x-microsoft.net.object.bytearray.base64">\n'
            '    <value>%s</value>\n  </data>\n' % (name, typename, DRAWING, base64.b64encode(data).decode()))


def kind_of(text, start, end, method):
    """The blank kind for the read text[start:end], from the type the code casts it to."""
    if method.lower() == 'getstring':
        return 'string'
    before, after = text[max(0, start - 160):start], text[end:end + 160]
    vb = re.search(r'\b(?:CType|DirectCast|TryCast)\s*\(\s*$', before, re.I) and re.match(r'\s*,\s*([\w.]+)\s*\)', after)
    cs = re.search(r'\(\s*([\w.]+)\s*\)\s*\(?\s*$', before)      # (T)(resources.GetObject("x")) in C#
    cast = vb.group(1) if vb else cs.group(1) if cs else ''
    last = cast.split('.')[-1]
    if last == 'Icon':
        return 'icon'
    if last in ('Image', 'Bitmap'):
        return 'image'
    if last == 'ImageListStreamer':
        return 'imagelist'
    return 'null'


def resx_path(folder, cls, declaring_file):
    for ext in ('.vb', '.cs'):
        if os.path.exists(os.path.join(folder, cls + ext)):
            return os.path.join(folder, cls + '.resx'), os.path.join(folder, cls + ext)
    base = os.path.basename(declaring_file).rsplit('.', 1)[0]
    return os.path.join(folder, base + '.resx'), declaring_file


def main(files):
    forms = {}  # resx path -> (class, dependent file, {name: kind})
    for path in files:
        text = open(path, encoding='utf-8', errors='replace').read()
        decls = [(m.start(), m.group(1) or m.group(3), (m.group(2) or m.group(4)).split('.')[-1])
                 for m in DECLARATION.finditer(text)]
        for i, (pos, var, cls) in enumerate(decls):
            stop = decls[i + 1][0] if i + 1 < len(decls) else len(text)
            target, dependent = resx_path(os.path.dirname(os.path.abspath(path)), cls, path)
            names = forms.setdefault(target, (cls, dependent, {}))[2]
            for r in re.finditer(r'\b%s\s*\.\s*(GetObject|GetString)\s*\(\s*"([^"]*)"\s*\)' % re.escape(var),
                                 text[pos:stop], re.I):
                names.setdefault(r.group(2), kind_of(text, pos + r.start(), pos + r.end(), r.group(1)))
    for target, (cls, dependent, names) in sorted(forms.items()):
        if os.path.exists(target) and MARK not in open(target, encoding='utf-8', errors='replace').read():
            print('%s: exists and was not written by this script; left alone' % target)
            continue
        first = TYPE_DECL.search(open(dependent, encoding='utf-8', errors='replace').read())
        if not first or first.group(1) != cls:
            print('%s: warning: the first type in %s is not %s, so the resource name will not match'
                  % (target, os.path.basename(dependent), cls))
        with open(target, 'w', encoding='utf-8', newline='\n') as out:
            out.write(HEADER + ''.join(entry_xml(n, k) for n, k in sorted(names.items())) + '</root>\n')
        print('%s: %s, %d resource(s): %s' % (target, cls, len(names),
                                              ', '.join('%s (%s)' % (n, k) for n, k in sorted(names.items()))))
    return 0


if __name__ == '__main__':
    if len(sys.argv) < 2:
        sys.exit(__doc__)
    sys.exit(main(sys.argv[1:]))
