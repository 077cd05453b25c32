#!/usr/bin/env python3
"""Writes LanguageFiles/Language.csv and Alarm.csv: every literal key the program's files ask of
Language(...) / Language_Alarm(...), tab separated as Utilities.Load_International_Msg reads them
(column 0 the key, then one column a language, all in plain English)."""
import re, glob, os, functools
here = os.path.dirname(os.path.abspath(__file__))
src = os.path.join(here, '..', 'src')
keys = {'Language': set(), 'Language_Alarm': set()}
designer = {}
texts = {}
files = glob.glob(os.path.join(src, '**', '*.vb'), recursive=True)
read = lambda f: open(f, encoding='utf-8-sig', errors='replace').read()
sources = {f: read(f) for f in files}
# Every part's files, for the enums and declarations a built key's variable part comes from.
parts = {f: read(f) for f in glob.glob(os.path.join(src, '..', '..', '0*', 'src', '**', '*.vb'), recursive=True)}

def words(name):
    # CE_CreatingModemDevice -> Creating Modem Device, PLATINUM_PRO -> Platinum Pro
    name = re.sub(r'^[A-Z]{1,4}_(?=[A-Z][a-z])', '', name).strip('_')
    name = ' '.join(w.capitalize() if w.isupper() and w.isalpha() and len(w) > 1 else w for w in name.split('_'))
    return re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', name).strip()

enums = {}
for t in parts.values():
    for name, body in re.findall(r'\bEnum\s+(\w+)[^\n]*\n(.*?)\n\s*End Enum', t, re.S):
        enums.setdefault(name, re.findall(r'^[ \t]*(\w+)[ \t]*(?:=[ \t]*([\w.]+))?', re.sub(r"'.*", '', body), re.M))

def members(name):
    # [(member, value, alias)]: a member takes its given number, another member's, or the last one plus one
    out, last = [], -1
    for m, v in enums[name]:
        v = v or None
        alias = bool(v) and not re.match(r'^-?\d+$', v)
        if alias:
            e, _, n = v.rpartition('.')
            v = next((x for y, x, _ in (members(e) if e in enums and e != name else out) if y == n), None)
        last = int(v) if v is not None else last + 1
        out.append((m, last, alias))
    return out

def split(expr, sep):
    # splits at sep outside parentheses, braces and strings
    parts_, depth, cur, q = [], 0, '', False
    for c in expr:
        q ^= c == '"'
        if not q:
            if c == sep and depth == 0:
                parts_.append(cur); cur = ''; continue
            depth += (c in '({') - (c in ')}')
        cur += c
    return parts_ + [cur]

@functools.lru_cache(None)
def values(expr, f, depth=0):
    """The [(text, English)] a part of a key takes as the code gives it: a literal; an enum's member
    names (.ToString) or numbers (&); the literals or enum members a name is set to or handed in."""
    expr = re.sub(r'\s*_\s*\n\s*', ' ', expr).strip()
    while re.match(r'^(CStr|CInt)?\((.*)\)$', expr, re.S) and len(split(expr[expr.index('(') + 1:-1], ',')) == 1:
        expr = expr[expr.index('(') + 1:-1].strip()
    if re.match(r'^"[^"]*"$', expr):
        return [(expr[1:-1], None)]
    if expr.startswith('{'):
        return [(v, None) for v in re.findall(r'"([^"]*)"', expr)]
    if depth > 2:
        return []
    names = bool(re.search(r'\.ToString(\(\))?$', expr))
    chain = re.sub(r'\.ToString(\(\))?$', '', expr)
    while re.search(r'\([^()]*\)', chain):
        chain = re.sub(r'\([^()]*\)', '', chain)
    chain = re.sub(r'\.Item$', '', chain)
    e, _, name = chain.rpartition('.')
    e = e.rpartition('.')[2]
    if not re.match(r'^\w+$', name):
        return []
    if e in enums:
        return [(name if names else str(v), words(name)) for m, v, _ in members(e) if m == name]
    enum = None
    for scope in ({f: sources.get(f, '')}, parts):
        found = {t for s in scope.values() for t in re.findall(r'\b' + name + r'\b(?:\(\))?\s+As\s+(?:New\s+)?(?:\w+\.)?(\w+)', s) if t in enums}
        if found:
            enum = found.pop() if len(found) == 1 else HINTS.get(name)
            break
    enum = enum or HINTS.get(name)
    if name in GIVEN:
        return [(v, None) for v in GIVEN[name]]
    if enum:
        # By name: every name of a value, as Mono's Enum.ToString may give an alias (VentMode 0
        # reads PrecisionMode); the English is the first name's.
        first = {}
        for m, v, alias in members(enum):
            first.setdefault(v, m)
        return [(m, words(first[v])) for m, v, alias in members(enum)
                if not re.search(r'_(START|END)$', m)] if names else \
               list({str(v): (str(v), words(m)) for m, v, alias in reversed(members(enum))
                     if not alias and not re.search(r'_(START|END)$', m)}.values())
    # a name set to literals or members (in its own file, else any of the program's files), or a
    # For Each over a list, or a parameter: what the method's callers in the file hand in
    out = []
    for scope in ({f: sources.get(f, '')}, sources):
        for fn, s in scope.items():
            for rhs in re.findall(r'\b' + name + r'\b(?:\s+As\s+(?:New\s+)?[\w.]+(?:\(Of \w+\))?)?\s*(?:=|From|(?=\(New String\(\) \{))\s*([^\n]+)', s):
                if not re.search(r'\b' + name + r'\b', rhs):
                    out += values(rhs.replace('New String() ', '').rstrip(')').lstrip('(') if '{' in rhs else rhs, fn, depth + 1)
            for lst in re.findall(r'For Each ' + name + r' As \w+ In (\w+)', s):
                out += values(lst, fn, depth + 1)
            for sub, params in re.findall(r'Sub (\w+)\(([^)\n]*\bByVal ' + name + r' As [^)\n]*)\)', s):
                i = [p.split(' As ')[0].split()[-1] for p in params.split(',')].index(name)
                for args in re.findall(r'\b' + sub + r'\(([^\n]*)\)', s):
                    a = split(args, ',')
                    if len(a) > i and 'ByVal' not in args:
                        out += values(a[i], fn, depth + 1)
        if out:
            break
    return out

# Names whose declarations the tool can't tell apart: the enum the program hands the key from
# (clsSite's CommunicationError, cController's VentMode).
HINTS = {'ErrorCode': 'CommunicationErrorCodes', 'VentMode': 'VentMode'}

# modMain takes the "_FarmNet" keys, as FarmNet.vbproj's Product is FarmNet.
GIVEN = {'appName': ['_FarmNet']}

def pair(key):
    # COMMON_off_on0 -> Off: a key ending in two words takes the index of one of them
    m = re.match(r'.*_(off_on|on_off|no_yes|yes_no)([01])$', key, re.I)
    return m and m.group(1).split('_')[int(m.group(2))].capitalize()

for f, text in sources.items():
    for coll, start in [(m.group(1), m.end()) for m in re.finditer(r'\b(Language_Alarm|Language)(?:\.Item)?\(', text)]:
        arg = split(text[start:start + 1000], ')')[0]
        if re.match(r'^\s*"[^"]+"\s*$', arg):
            keys[coll].add(arg.strip()[1:-1])
            continue
        if re.search(r'\bLanguage\b|As Lang\b|index_lng|RequestedLangauge', arg) or not arg.strip():
            continue
        # a built key: every combination of the values its parts take
        built = [('', None)]
        for part in split(arg, '&'):
            if re.match(r'^\s*"[^"]*"\s*$', part):
                built = [(k + part.strip()[1:-1], e) for k, e in built]
            elif all(pair(k + '0') for k, _ in built):
                built = [(k + i, pair(k + i)) for k, _ in built for i in '01']
            else:
                built = [(k + v, ev or e) for k, e in built for v, ev in values(part, f)]
        for k, e in built:
            if k and not k.endswith('_'):
                keys[coll].add(k)
                if e:
                    texts.setdefault(k, e)
# modMain's tab caption of a Smart house: its type key takes "_" and the Smart type's number
# ("COMMON_Control_Type" & "61_9" & "_FarmNet"), one a type the enum numbers.
smart = next(v for m, v, _ in members('ControllerType') if m == 'CONTOLLER_SMART')
for m, v in enums['SmartType']:
    if re.match(r'^\d+$', v or ''):
        keys['Language'].add('COMMON_Control_Type%d_%s_FarmNet' % (smart, v))
        texts['COMMON_Control_Type%d_%s_FarmNet' % (smart, v)] = words(m.replace('Controller_', ''))
form = lambda f: os.path.basename(f).split('.')[0].lower()
for f, text in sources.items():
    # The designers' own texts: Me.<control>.<Text|ToolTipText> = "...", by form (the file name's stem)
    for ctl, prop, value in re.findall(r'Me\.(\w+)\.(Text|ToolTipText) = "([^"]+)"', text):
        designer[(form(f), ctl, prop)] = value
candidates = {}
for f, text in sources.items():
    # <control>.<Text|ToolTipText> = Language("KEY"): the key's English is the designer's text (the
    # text most of the key's controls carry).
    for ctl, prop, key, more in re.findall(r'(\w+)\.(Text|ToolTipText) = (?:CStr\()?Language(?:\.Item)?\("([^"]+)"\)\)?(\.ToString[^\n]*)?\s*$', text, re.M):
        value = designer.get((form(f), ctl, prop), '')
        # (a text the caller edits, .ToString.Replace(...): the designer's own text only)
        if key in texts or ctl == 'Me' or more and not value:
            continue
        # A designer default ("ToolStripButton3", "Label3") or the control's own name as its text
        # ("lblFTPAddress") or another control's name ("lblPortNumber") says nothing: the control's name does.
        if value in ('', ctl) or re.match(r'^(ToolStrip\w*|Label|Button|CheckBox|GroupBox)\d+$|^(btn|lbl|chk|cmd|txt|grp|frm|opt|mnu)[A-Z]\w*$', value):
            name = re.sub(r'^(btn|lbl|chk|cmd|txt|grp|frm|opt|mnu)', '', re.sub(r'^[ml]_', '', ctl))
            name = re.sub(r'ToolStripMenuItem\d*$', '', name)
            value = re.sub(r'(?<=[a-z])(?=[A-Z])|(?<=[A-Z])(?=[A-Z][a-z])', ' ', name).replace('_', ' ').strip()
        candidates.setdefault(key, []).append(value.replace('&&', '&').replace('&', ''))
texts.update((k, max(v, key=v.count)) for k, v in candidates.items())
# A table the program hands its own collection (If TypeOf TableObj Is AlarmReset Then
# TableObj.LangCollection = Language): the literal keys of that class in the parts the file imports.
for f, text in sources.items():
    for obj, cls in re.findall(r'TypeOf (\w+) Is (\w+) Then\s*\n\s*\1\.LangCollection = Language\b', text):
        for ns in re.findall(r'^Imports (\w+)\s*$', text, re.M):
            for g in glob.glob(os.path.join(src, '..', '..', '0*_' + ns, 'src', '*.vb')):
                for body in re.findall(r'^Public Class ' + cls + r'\b(.*?)^End Class', parts.get(g, ''), re.M | re.S):
                    keys['Language'].update(re.findall(r'\bLanguage(?:\.Item)?\(\s*"([^"]+)"\s*\)', body))
# The sensors server's answers: Language("COMMON_WCF_" & error code name) (frmSensorsDBServiceRegister).
codes = open(os.path.join(here, '..', '..', '026_SensorsDBManager', 'src', 'clsSensorDBManager.EnumsAndStructures.vb'), encoding='utf-8-sig').read()
keys['Language'].update('COMMON_WCF_' + c for c in re.findall(r'^\s*(Err_\w+) = -', codes, re.M))
# The alarm texts: "Alarm_List_" & (alarm code And 255) (histories, active alarms, the alarm upload).
keys['Language_Alarm'].update('Alarm_List_%d' % n for n in range(256))
# (no list names a code's alarm: its text is Alarm and the code)
texts.update(('Alarm_List_%d' % n, 'Alarm %d' % n) for n in range(256))
# the texts written from their callers of keys that would read as the key and a number (texts.tsv)
for line in open(os.path.join(here, 'texts.tsv'), encoding='utf-8'):
    k, e, where = (line.rstrip('\n').split('\t') + ['', ''])[:3]
    if not line.startswith('#') and where in ('', 'program'): texts[k] = e
def english(key):
    if key in texts:
        return texts[key]
    words = re.sub(r'^COMMON_', '', key).replace('_', ' ')
    return re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', words).strip()
os.makedirs(os.path.join(src, 'LanguageFiles'), exist_ok=True)
for coll, name in (('Language', 'Language.csv'), ('Language_Alarm', 'Alarm.csv')):
    with open(os.path.join(src, 'LanguageFiles', name), 'w', encoding='utf-8', newline='\r\n') as out:
        for key in sorted(keys[coll]):
            out.write('\t'.join([key] + [english(key)] * 19) + '\n')
    print(name, len(keys[coll]))
