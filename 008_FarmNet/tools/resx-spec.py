#!/usr/bin/env python3
"""Lists the resources each form's designer reads (name, kind, image count) for make-resx.cs."""
import re, glob, os
src = os.path.join(os.path.dirname(__file__), '..', 'src')
out = []
for d in sorted(glob.glob(os.path.join(src, '*.[Dd]esigner.vb'))):
    text = open(d, encoding='utf-8-sig', errors='replace').read()
    names = re.findall(r'resources\.GetObject\("([^"]+)"\)\s*,\s*System\.(?:Drawing|Windows\.Forms)\.(\w+)', text)
    if not names:
        continue
    cls = re.search(r'Partial (?:\w+ )*Class (\w+)', text).group(1)
    for name, kind in names:
        count = 0
        if kind == 'ImageListStreamer':
            il = name.split('.')[0]
            idx = [int(i) for i in re.findall(r'Me\.%s\.Images\.SetKeyName\((\d+)' % re.escape(il), text)]
            count = max(idx) + 1 if idx else 0
        out.append('%s|%s|%s|%d' % (cls, name, kind, count))
# My.Resources: the bitmaps and icons Resources.Designer.vb reads.
text = open(os.path.join(src, 'My', 'Resources', 'Resources.Designer.vb'), encoding='utf-8-sig').read()
for name, kind in re.findall(r'GetObject\("([^"]+)", resourceCulture\)\s*\n\s*Return CType\(obj,\s*System\.Drawing\.(\w+)\)', text):
    out.append('My/Resources/Resources|%s|%s|0' % (name, kind))
print('\n'.join(out))
