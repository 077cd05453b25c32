#!/usr/bin/env python3
"""Writes a controller's language file (LanguageFiles/LANGUAGE_*.CSV, tab separated): the menu rows
clsControllerMenu reads (header: key, the language columns, attributes in columns 26-36; one
Menu_Item row a menu and a table, English the key the controller class selects by) up to
END_OF_MENU_ITEMS, then the texts cController.ReadCSV loads: every key the controller, its tables and
the classes they use from other parts ask of Language(...) (m_objLanguageControl), a key built by
appending a number with the numbers 0-15 (or as below), one built from an enum member with each member."""
import re, glob, os, sys
# the language columns by their Lang values (1-17): the program selects the ten first and Arabic to
# Italian (modMain takes ALL as Arabic; clsXML gives French for English)
LANGS = ["english", "spanish", "polish", "chinese", "hebrew", "russian", "portuguese", "japanese", "korean", "Romanian",
         "END_OF_LANGUAGE", "ALL", "Arabic", "Czech", "French", "German", "Italian"]
ATTRS = ["menuid", "parentmenuid", "menulevel", "menuorder", "orderforversion", "orderformode",
         "controllerversion", "controllermode", "iconid", "andup", "controllertype"]
WIDTH = 37
OUT = ''
# the texts written from their callers of keys that would read as the key and a number (texts.tsv)
TEXTS = {}
for line in open(os.path.join(os.path.dirname(os.path.abspath(__file__)), 'texts.tsv'), encoding='utf-8'):
    k, e, where = (line.rstrip('\n').split('\t') + ['', ''])[:3]
    if not line.startswith('#') and where in ('', 'controllers'): TEXTS[k] = e
    # where a file's name: that file's text of the key (the Pro's curve columns are not the 2.23's)
    if not line.startswith('#') and where.endswith('.CSV'): TEXTS[where, k] = e

def english(k):
    if (OUT, k) in TEXTS: return TEXTS[OUT, k]
    if k in TEXTS: return TEXTS[k]
    if k in NAMED: return NAMED[k]
    # a column header named by its column (SiloEventColumnHeader_EventCode)
    if re.match(r'\w+ColumnHeader_[A-Za-z]\w*$', k): return member_words(k.split('ColumnHeader_')[1])
    # 0 is Off / No and 1 On / Yes, whatever the key's word order (DalnoMex ON_OFF, YES_NO); the
    # AC2000's Ac2_Yes_No0 is its Yes (Configuration shows it for an empty house of 1)
    m = re.match(r'.*_(OFF_ON|NO_YES|ON_OFF|YES_NO)(\d+)$', k, re.I)
    if m:
        i = int(m.group(2)); words = m.group(1).title().split('_')
        if not k.startswith('Ac2'): words = ['Off', 'On'] if 'ON' in m.group(1).upper() else ['No', 'Yes']
        return words[i] if i < 2 else ''
    if k.startswith('RelayCode_'): return k[10:].replace('_', ' ')
    # a devices group (the Pro's DeviceGroup_ rows, by the group's name the code asks the devices groups
    # manager about): the device's name, which the tables show with a device's number (Auger1) and compare
    # with the Relay_layout_ texts and the Jalbera drive's fan types; its words kept as written (STIR_FAN
    # apart from StirFan: a group is looked up by its name)
    if k.startswith('DeviceGroup_'): return re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', k[12:].replace('_', ' '))
    # a Curve Status hot key row (HotKeyCurveStatus_TargetTemperature): the row's name
    m = re.match(r'HotKeyCurveStatus_(\w+)$', k)
    if m: return member_words(m.group(1))
    # a System Parameters section's header row (Sys_Param_Radiant_Header): the section's name
    m = re.match(r'Sys_Param_(\w+?)_?(?:Header(?:_\w+)?)?$', k)
    if m: return member_words(m.group(1))
    # an Alarm Setting section's header row (AlarmSetting_WaterOverFlowHeader, AlarmSetting_AugerEmptyAlarm): its name
    m = re.match(r'AlarmSetting_([A-Za-z]+?)(?:Header)?$', k)
    if m: return member_words(m.group(1))
    # a 2.82 event (NewHistoryEvent: PPE_Event_list and the event's source; GetEventMessage puts " #" and the
    # record's number for the #): Event, the source and its number
    m = re.match(r'PPE_Event_list(\d+)$', k)
    if m: return 'Event %s#' % m.group(1)
    # a Pro event (HistoryAlarms from memory version 24: PP_H_EventNew and the event's source code): Event and the code
    m = re.match(r'PP_H_EventNew(\d+)$', k)
    if m: return 'Event ' + m.group(1)
    # a history item (cPlatinumProHistoryTable), # the sensor's number: Temp # Min, Growth Day
    if k.startswith('HistoryViewItem_') and not k[-1].isdigit():
        s = ' '.join(w.capitalize() if w.isupper() and w.isalpha() else w for w in k[16:].replace('SENSOR', '#').split('_'))
        return re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', s)
    k = k.split('.')[-1]
    s = re.sub(r'^(?:[A-Z0-9]+|Ac2m?)_', '', k).replace('_', ' ')
    return re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', s).strip()

def enum_names(f, name):
    t = open(f, encoding='utf-8-sig', errors='replace').read()
    body = re.search(r'Enum\s+' + name + r'\b.*?\n(.*?)\n\s*End Enum', t, re.S).group(1)
    return [m for m in re.findall(r"^\s*(\w+)", re.sub(r"'.*", '', body), re.M)]

def enum_values(f, name):
    # each value of an enum with the first member that has it (a member takes its given value, a
    # sum of members and the file's Const numbers, or the last plus one)
    t = open(f, encoding='utf-8-sig', errors='replace').read()
    known = {k: int(v) for k, v in re.findall(r'\bConst\s+(\w+)\s+As\s+\w+\s*=\s*(\d+)', t)}
    body = re.search(r'Enum\s+' + name + r'\b.*?\n(.*?)\n\s*End Enum', t, re.S).group(1)
    values, last = {}, -1
    for m, v in re.findall(r'^\s*(\w+)(?:\s*=\s*([^\n]+))?', re.sub(r"'.*", '', body), re.M):
        last = known[m] = eval(re.sub(r'\b[A-Za-z_]\w*\b', lambda x: str(known[x.group(0)]), v)) if v.strip() else last + 1
        values.setdefault(last, m)
    return values

def case_keys(f, sub):
    # the table keys a menu method selects by (its Case "..." labels), in order
    t = open(f, encoding='utf-8-sig', errors='replace').read()
    body = re.search(r'Sub ' + sub + r'\(.*?\n(.*?)\n\s*End Sub', t, re.S).group(1)
    keys = []
    for line in re.findall(r'^\s*Case\s+(".*)$', body, re.M):
        keys += [k for k in re.findall(r'"([^"]+)"', line) if k not in keys]
    return keys

def widen(path):
    # a menu file written by hand (017's PP_PIGS_MENU.CSV, comma separated): the header names every
    # language column and each menu row's added columns (11-17) take its English text
    text = open(path, encoding='utf-8-sig', newline='').read()
    rows = [l.split(',') for l in text.splitlines()]
    rows[0][11:1 + len(LANGS)] = LANGS[10:]
    for r in rows[1:]:
        if r[0].startswith('Menu_Item'): r[11:1 + len(LANGS)] = [r[1]] * (len(LANGS) - 10)
    eol = '\r\n' if '\r\n' in text else '\n'
    open(path, 'w', encoding='utf-8', newline='').write(eol.join(','.join(r) for r in rows) + eol)

ROOT = os.path.join(os.path.dirname(os.path.abspath(__file__)), '..', '..')
read = lambda f: open(f, encoding='utf-8-sig', errors='replace').read()
# each part's namespace (its project's RootNamespace) and project-wide Imports (aliases included)
NS, IMPORTS = {}, {}
for proj in glob.glob(os.path.join(ROOT, '0*', 'src', '*.vbproj')):
    part, p = proj.split(os.sep)[-3], read(proj)
    NS[re.search(r'<RootNamespace>(\w*)', p).group(1)] = part
    IMPORTS[part] = re.findall(r'<Import Include="([^"]+)"', p)
def part_of(f):
    return os.path.relpath(f, ROOT).split(os.sep)[0]
def blocks(t):
    # the top-level Class/Structure/Module blocks of a file: [(name, text)]
    out, depth, start = [], 0, None
    for m in re.finditer(r'^[ \t]*(?:(?:Public|Friend|Private|Protected|Partial|MustInherit|NotInheritable|Shadows)\s+)*(Class|Structure|Module)\s+(\w+)|^[ \t]*End (?:Class|Structure|Module)\b', t, re.M):
        if m.group(1):
            if depth == 0: start = m
            depth += 1
        elif depth:
            depth -= 1
            if depth == 0: out.append((start.group(2), t[start.start():m.end()]))
    return out
TYPES, ENUMS, ENUMFILES = {}, {}, {}
for f in glob.glob(os.path.join(ROOT, '0*', 'src', '**', '*.vb'), recursive=True):
    t, p = read(f), part_of(f)
    imports = re.findall(r'^Imports\s+([^\n\']+?)\s*$', t, re.M) + IMPORTS.get(p, [])
    # the table parts' classes (the program's, configuration's and charts' texts are Language.csv's)
    for name, body in blocks(t) if p[:3] in ('001', '002', '003', '004', '005', '010', '013', '015', '017', '018', '019', '021', '022', '025', '027') else ():
        TYPES.setdefault((p, name), []).append((body, p, imports, f))
    for name, body in re.findall(r'\bEnum\s+(\w+)[^\n]*\n(.*?)\n\s*End Enum', t, re.S):
        ENUMS.setdefault((p, name), re.findall(r'^[ \t]*([A-Za-z]\w*)', re.sub(r"'.*", '', body), re.M))
        ENUMFILES.setdefault((p, name), f)

def used(sources):
    """The classes of other parts the sources make or inherit (New X, Inherits X; Ns.X or an Imports
    alias names the part, else the source's own part and the ones it imports), and theirs in turn:
    their texts are asked of the same language file (the Ralsator and SolnoLio tables a family uses)."""
    own = {os.path.abspath(f) for f in sources}
    todo = [(read(f), part_of(f), re.findall(r'^Imports\s+([^\n\']+?)\s*$', read(f), re.M) + IMPORTS.get(part_of(f), []), f) for f in sources]
    seen, out = set(), []
    while todo:
        t, p, imports, _ = todo.pop()
        alias = dict(re.match(r'(\w+)\s*=\s*([\w.]+)$', i).groups() for i in imports if '=' in i)
        for q, n in re.findall(r'\b(?:Inherits|New)\s+(?:(\w+)\.)?(\w+)\b', t):
            q, n = alias[n].rsplit('.', 1) if not q and n in alias and '.' in alias[n] else (q, n)
            for c in [NS[q]] if q in NS else [p] + [NS[i] for i in imports if i in NS]:
                if (c, n) in TYPES:
                    if (c, n) not in seen:
                        seen.add((c, n))
                        todo += TYPES[(c, n)]
                        out += [(c, b) for b, _, _, f in TYPES[(c, n)] if os.path.abspath(f) not in own]
                    break
    return out

def member_words(m):
    # an enum member in plain English: CenterHigh -> Center High, VARIABLE_SPEED_1 -> Variable Speed 1
    # (an event's _EVNT dropped: the silo events' Event column)
    # (an all-capitals word capitalized, its number apart: FAN7 -> Fan 7; two letters kept but for a word: AO, Of)
    s = ' '.join(re.sub(r'^([A-Z]{3,}|OF|IS|AT|TO|IN|ON|OR|BY|NO|UP|IF|AS|AN)(\d*)$', lambda x: x.group(1).capitalize() + ' ' + x.group(2), w).strip()
                 for w in re.sub(r'_EVNT$', '', m).split('_') if w)
    return re.sub(r'(?<=[a-z])(?=[A-Z][a-z0-9]|[0-9])|(?<=[A-Z0-9])(?=[A-Z][a-z])', ' ', s).strip()

def enum_of(expr, t, p, at=None):
    # the member names a built key's part gives: CType(x, E).ToString, E.Member.ToString, a name
    # declared As E .ToString ((x).ToString too; the name's last declaration before the key)
    enum = lambda e: ENUMS.get((p, e)) or next((v for (q, n), v in ENUMS.items() if n == e), None)
    end = r'\.ToString(?:\(\))?\s*(?:\)|&)'
    m = re.match(r'\s*CType\([^,]+,\s*(?:\w+\.)*(\w+)\)' + end, expr)
    if m: return enum(m.group(1))
    m = re.match(r'\s*\(?(?:\w+(?:\([^()]*\))?\.)*?(?:(\w+)\.)?(\w+)(?:\([^()]*\))?\)?' + end, expr)
    if not m: return None
    if m.group(1) and m.group(2) in (enum(m.group(1)) or []): return [m.group(2)]
    d = re.findall(r'\b' + m.group(2) + r'\s+As\s+(?:\w+\.)*(\w+)', t[:at]) or re.findall(r'\b' + m.group(2) + r'\s+As\s+(?:\w+\.)*(\w+)', t)[:1]
    return enum(d[-1]) if d else None

NAMED = {}

def numbers(k, expr, t, end='', at=None):
    given = {int(x[len(k):len(x) - len(end)]) for x in (x if isinstance(x, str) else x[1] for x in TEXTS if isinstance(x, str) or x[0] == OUT)
             if x.startswith(k) and x.endswith(end) and x[len(k):len(x) - len(end)].isdigit()}
    name = re.match(r'\s*(?:CStr\(|CInt\()?(\w+)\)?\s*(?:\)|&\s*"\w+"\s*\))', expr)
    # (the last For of that name before the key: its bound, where a number)
    loop = name and (re.findall(r'\bFor\s+' + name.group(1) + r'(?:\s+As\s+\w+)?\s*=\s*(\w+)\s+To\s+(\S+)', t[:at]) or [('', '')])[-1]
    # a prefix texts.tsv gives as the key and # for this file takes only the numbers it gives (a key
    # ending in a name, not a number: "Temp_Def_" & a sensor group's name)
    if (OUT, k + '#') in TEXTS: return given
    # (from its start, where a number: For i = 8 To 12 asks 8-12)
    return given | set(range(int(loop[0]) if loop[0].isdigit() else 0, int(loop[1]) + 1)) if loop and loop[1].isdigit() else given or range(16)

def write(out, menus, sources, extra=(), ctype='ALL', words=r'(?i:Language|LangCollection|m_objLanguageControl)', devices=()):
    global OUT
    OUT, rows = os.path.basename(out), []
    head = ['key'] + LANGS + [''] * (26 - 1 - len(LANGS)) + ATTRS
    rows.append(head)
    # Scale History is an item of the Scale menu where there is one (of the same type): the collect
    # names it from there but for the AC types (cController.GetTablesNamesAndKeys), and the
    # controllers route its request to HISTORY whatever the menu
    menus = [list(m) for m in menus]
    for h, s in ((h, s) for h in menus for s in menus if h[0] == 'History' and s[0] == 'Scale' and h[2:] == s[2:]):
        s[1] = list(s[1]) + [i for i in h[1] if (i[0] if isinstance(i, tuple) else i) == 'Scale History']
        h[1] = [i for i in h[1] if (i[0] if isinstance(i, tuple) else i) != 'Scale History']
    menuid = 0
    for order, menu in enumerate(menus, 1):
        # a menu given as (name, items, type) is offered, with its items, to that controller type only
        menu, items, mtype = menu if len(menu) == 3 else menu + [ctype]
        menuid += 1; parent = menuid
        rows.append(['Menu_Item_%d' % parent] + [menu] * len(LANGS) + [''] * (26 - 1 - len(LANGS)) +
                    [str(parent), '0', '0', str(order), '0', '0', 'ALL', 'ALL', '0', '', mtype])
        for sub, item in enumerate(items, 1):
            menuid += 1
            # an item given as (name, type) is offered to that controller type only
            item, itype = item if isinstance(item, tuple) else (item, mtype)
            # (English is the key the controller selects by; a key of joined words, LightForNoFeedDays, shows
            # its words in the languages shown)
            shown = member_words(item) if re.fullmatch(r'(?:[A-Z][a-z]+){2,}', item) else item
            rows.append(['Menu_Item_%d' % menuid, item] + [shown] * (len(LANGS) - 1) + [''] * (26 - 1 - len(LANGS)) +
                        [str(menuid), str(parent), '1', str(sub), '0', '0', 'ALL', 'ALL', '0', '', itype])
    rows.append(['END_OF_MENU_ITEMS'])
    # the AC family's device names (relay functions by code) stand between these marks
    if devices:
        rows += [['START_OF_DEVICE_GROUP']] + [[k] + [english(k)] * 19 for k in devices] + [['END_OF_DEVICE_GROUP']]
    keys = {}
    for f in sources + used(sources):
        p, t = f if isinstance(f, tuple) else (part_of(f), read(f))
        # (an interpolated string with no expression is a literal too: Language($"AlarmSetting_FeedHeader"))
        for k in re.findall(r'\b' + words + r'(?:\.Item)?\(\s*\$?"([^"\t{]+)"\s*\)', t): keys[k] = None
        for at, k, expr in ((m.start(), *m.groups()) for m in re.finditer(r'\b' + words + r'(?:\.Item)?\(\s*"(\w[\w ]*\w)"\s*[&+]([^\n]*)', t)):
            # a key ending in an enum member's name (.ToString) takes each member, its text the member's
            members = enum_of(expr, t, p, at)
            # one ending in the number of a name declared As an enum takes each value, its text the member's
            e = re.match(r'\s*(\w+)\s*\)', expr)
            e = e and (re.findall(r'\b' + e.group(1) + r'\s+As\s+(\w+)', t[:at]) or [''])[-1]
            e = (p, e) if (p, e) in ENUMFILES else next((x for x in ENUMFILES if x[1] == e), None)
            try: e = e and not members and enum_values(ENUMFILES[e], e[1])
            except (KeyError, SyntaxError, NameError): e = None  # (a value the file can't reckon: the numbers below)
            for v, m in (e or {}).items():
                keys[k + str(v)] = None; NAMED.setdefault(k + str(v), member_words(m)); members = True
            # or an item of a list of literals (m_strListDBTableColumnsNames.AddRange({...}) or AddRange(New String() {...}): the column names)
            lst = re.match(r'\s*(\w+)(?:\.Item)?\(\w+\)\)', expr)
            members = members or lst and [x for b in re.findall(r'\b' + lst.group(1) + r'\.AddRange\(\s*(?:New\s+String\(\)\s*)?\{(.*?)\}', t, re.S) for x in re.findall(r'"(\w+)"', b)] or None
            for m in members if isinstance(members, list) else []:
                keys[k + m] = None; NAMED.setdefault(k + m, member_words(m))
            # (a key with a literal and more after the number, "PPE_Min_Max" & mode & "_" & i: texts.tsv's keys)
            if not k.startswith('Alarm_List_') and not members and not re.match(r'[^&\n]*&\s*"\w*"\s*&', expr):
                # the numbers 0-15, or the range of the For loop of the name appended; where
                # texts.tsv writes the prefix's numbers (the values its caller shows), those; a
                # literal after the number ends the key ("Ac2_Config_Row" & i & "_Ver3")
                end = re.match(r'\s*\w+\s*&\s*"(\w+)"\s*\)', expr)
                end = end.group(1) if end else ''
                for i in numbers(k, expr, t, end, at): keys[k + str(i) + end] = None
        # the keys of a list of literals whose items are asked for (Language.Item(list.Item(i)))
        for var, body in re.findall(r'\b(\w+)\s+As\s+New\s+List\(Of\s+String\)\(New\s+String\(\)\s*\{(.*?)\}', t, re.S):
            if re.search(r'\b' + words + r'(?:\.Item)?\(\s*' + var + r'(?:\.Item)?\(', t):
                for k in re.findall(r'"([A-Za-z0-9_]+)"', body): keys[k] = None
        # the items of a list of literals with a number appended (Language(m_listStrKeys(m_enumScaleMode) & i))
        for var in re.findall(r'\b' + words + r'(?:\.Item)?\(\s*(?:Me\.)?(\w+)\([^()]*\)\s*&', t):
            for body in re.findall(r'\b' + var + r'\s+As\s+(?:New\s+)?List\(Of\s+String\)[^{\n]*\{(.*?)\}', t, re.S):
                for k in re.findall(r'"(\w+)"', body):
                    for i in numbers(k, '', t): keys[k + str(i)] = None
        # a name set to a literal and a number, then asked for (lang_str = "PPE_Wind_Rain_Program" + i.ToString: Language(lang_str))
        for var, k in re.findall(r'\b(\w+)\s*=\s*"(\w+)"\s*[&+]\s*\w+(?:\.ToString(?:\(\))?)?\s*$', t, re.M):
            if re.search(r'\b' + words + r'(?:\.Item)?\(\s*' + var + r'\s*\)', t):
                for i in numbers(k, '', t): keys[k + str(i)] = None
        # the columns a history hands its base (MyBase.New(name, command, day, {"Water", "Feed"}, ...)), where
        # the base asks for each (For Each column As String In m_strListDBTableColumnsNames...: Language(column))
        if re.search(r'For Each (\w+) As String In m_strListDBTableColumnsNames\b.*\n\s*.*\b' + words + r'(?:\.Item)?\(\1\)', t):
            for body in re.findall(r'\bMyBase\.New\([^\n]*?\{([^}]*)\}', t):
                for k in re.findall(r'"(\w+)"(?!\s*&)', body): keys[k] = None; NAMED.setdefault(k, member_words(k))
        # a key built from a name that holds a literal (Dim s_col As String = "..._Col": Language(s_col & i))
        for var, k in re.findall(r'\b(\w+)(?:\s+As\s+String)?\s*=\s*"([A-Za-z0-9_]+)"', t):
            if re.search(r'\b' + words + r'(?:\.Item)?\(\s*' + var + r'\s*&', t):
                for i in numbers(k, '', t): keys[k + str(i)] = None
        for k in re.findall(r'"(HK_[A-Za-z0-9_]+)"', t): keys[k] = None
        # a key named by an enum member: a parsed or cast one (Language(CType(x, E).ToString)), each
        for e in re.findall(r'\b' + words + r'(?:\.Item)?\(\s*(?:\[Enum\]\.Parse\(GetType\(|CType\([^,()]+(?:\([^()]*\))?,\s*)(\w+)\)', t):
            for m in enum_of('CType(x, %s).ToString)' % e, t, p) or []: keys[m] = None; NAMED.setdefault(m, member_words(m))
        # a key named by an enum member (Language(Vent_Mode.MinimumVent.ToString))
        for k in re.findall(r'\b' + words + r'(?:\.Item)?\(\s*[A-Z]\w*\.([A-Z]\w*)\.ToString(?:\(\))?\s*\)', t): keys[k] = None
        # the hot key captions the controller lists (m_listStrHotHeysCaptionKeys)
        for k in re.findall(r'HotHeysCaptionKeys\.Add\([^,]+,\s*"(\w+)"\)', t): keys[k] = None
    for k in extra: keys[k] = None
    # the keys texts.tsv writes for this file (built in parts the scan does not follow: PPE_Min_Max0_1)
    for k in [x[1] for x in TEXTS if isinstance(x, tuple) and x[0] == OUT and not x[1].endswith('#')]: keys[k] = None
    for k in sorted(keys):
        rows.append([k] + [english(k)] * 19)
    open(out, 'w', encoding='utf-8').write('\n'.join('\t'.join(r) for r in rows) + '\n')

if __name__ == '__main__':
    # LANGUAGE_RSW2.CSV: the menus and table keys cControl_Rsw2 selects by, the texts of 013.
    here = os.path.dirname(os.path.abspath(__file__))
    root = os.path.join(here, '..', '..')
    write(os.path.join(here, '..', 'src', 'LanguageFiles', 'LANGUAGE_RSW2.CSV'), [
        ('Control', ['Feed Time', 'Feed Cycle', 'Augers Time', 'Light', 'System Parameters', 'Male Filling', 'Female Filling', 'Male Feeding', 'Female Feeding']),
        ('Management', ['Silo 1 Inventory', 'Silo 2 Inventory', 'Time/Date', 'Alarm Reset', 'Alarm Time', 'Growth Day & Flock', 'New Flock']),
        ('History', ['Feed Supply', 'Silo1 Filling', 'Silo2 Filling', 'Feed And Water', 'Alarms', 'Events', 'Last Batch',
                     'Silo 1 Loading and Inventory', 'Silo 2 Loading and Inventory', 'Male Consumption', 'Female Consumption']),
        ('Test', ['Relays', 'Silo 1', 'Silo 2', 'Version']),
        ('Calibration', ['Feed-1 Per Pulse', 'Feed-2 Per Pulse', 'Water Per Pulse']),
        ('Configuration', ['Relay Function', 'Silo Layout']),
    ], sorted(glob.glob(os.path.join(root, '013_RSW2Tables', 'src', '*.vb'))) +
       [os.path.join(root, '008_FarmNet', 'src', 'cControl_Rsw2.vb')],
       # the per-pulse tables name their row's key in a field
       re.findall(r'm_strRowKey\b[^"\n]*"(\w+)"', open(os.path.join(root, '013_RSW2Tables', 'src', 'CalibrationPerPulse.vb')).read()))

    # LANGUAGE_SMART_FAMILY.CSV: the menus and table keys cControl_Smart selects by, the texts of 027
    # and of cControl_Smart (its device group names, on/off words, alarm status).
    fn = os.path.join(root, '008_FarmNet', 'src')
    smart = os.path.join(fn, 'cControl_Smart.vb')
    anywords = r'(?i:language|LangCollection|m_objLanguageControl|m_objLanguage)'
    write(os.path.join(here, '..', 'src', 'LanguageFiles', 'LANGUAGE_SMART_FAMILY.CSV'), [
        ('Main', case_keys(smart, 'ControlMenuTables')),
        ('Test', case_keys(smart, 'TestMenuTables')),
        ('History', case_keys(smart, 'SetReferenceToHistoryCommand')),
    ], sorted(glob.glob(os.path.join(root, '027_Smart', 'src', '*.vb'))) + [smart], words=anywords)

    # Language282.CSV, as cController.LoadControlLanguageFromCSV gives it to the RFS6 and the Platinum
    # 2.82: the RFS6 menus (controller type 5, RFS6Controller), beside them the menus and table keys
    # cControl2_82 selects by (type 28, Platinum3_082_AC2000CO2), and the texts of 019, cControl_RFS6,
    # 022 and cControl2_82 (and its base BasePlatinumController in
    # cController.NestedTypesAndBaseControllers: the hot key headers) and of the SolnoLio bases the
    # 022 tables inherit (history headers...), and the relay names.
    rfs6 = os.path.join(fn, 'cControl_RFS6.vb')
    p282 = os.path.join(fn, 'cControl2_82.vb')
    # the relay test names a relay by its code (RelaysTest.RelayName: PPE_Relay_Test and the code):
    # the name of the relay of that code
    relays282 = enum_values(os.path.join(root, '022_Belrirel', 'src', 'modConsts.vb'), 'Relays')
    for v, m in relays282.items(): NAMED['PPE_Relay_Test%d' % v] = english('RelayCode_' + m)
    write(os.path.join(here, '..', 'src', 'LanguageFiles', 'Language282.CSV'), [
        ('Control', case_keys(rfs6, 'ControlMenuTables')),
        ('Management', case_keys(rfs6, 'ManagmentMenuTables')),
        ('History', case_keys(rfs6, 'SetReferenceToHistoryCommand')),
        ('Test', case_keys(rfs6, 'TestMenuTables')),
        ('Calibration', case_keys(rfs6, 'CalibrationMenuTables')),
    ] + [(m, case_keys(p282, sub), '28') for m, sub in (
        ('Control', 'ControlMenuTables'), ('Device', 'DeviceMenuTables'), ('Management', 'ManageMenuTables'),
        ('Scale', 'ScaleMenuTables'), ('History', 'SetReferenceToHistoryCommand'), ('Test', 'TestMenuTables'),
        ('Service', 'ServiceMenuTables'), ('Installation', 'InstallMenuTables'))],
       sorted(glob.glob(os.path.join(root, '019_RFS6Tables', 'src', '*.vb'))) + [rfs6] +
       sorted(glob.glob(os.path.join(root, '022_Belrirel', 'src', '**', '*.vb'), recursive=True)) + [p282, os.path.join(fn, 'cController.NestedTypesAndBaseControllers.vb')] +
       sorted(f for n in ('cPlatinumTable*', 'cPlatinumHistoryBaseClass*', 'PlatinumHistoryMessages', 'SensorHistory', 'HistoryPropertyBaseTable')
              for f in glob.glob(os.path.join(root, '025_SolnoLio', 'src', n + '.vb'))),
       # the relay names cControl2_82.GetRelayLanguageString asks for: a Belrirel.modConsts.Relays
       # member's, or AS_RELAY_1 to 40 (codes 146-185)
       ['RelayCode_' + r for r in enum_names(os.path.join(root, '022_Belrirel', 'src', 'modConsts.vb'), 'Relays')] +
       ['RelayCode_AS_RELAY_%d' % i for i in range(1, 41)] + ['PPE_Relay_Test%d' % v for v in relays282] +
       # the event messages NewHistoryEvent asks by its record's source (a byte), as the Alarm_List_ rows
       ['PPE_Event_list%d' % i for i in range(256)],
       ctype='5', words=anywords)

    # Language223.CSV: the Platinum 2.23 family (and the 4.0x/4.09/Pigs classes built on cControl2_23):
    # the menus and table keys cControl2_23 opens, the texts of their tables and classes, the
    # hot key captions and a RelayCode_ name for each Ralsator.modConsts.Relays member.
    src = os.path.join(root, '008_FarmNet', 'src')
    ral = os.path.join(root, '021_Ralsator', 'src')
    c3, c4 = os.path.join(src, 'cControl2_23.MenuTables.vb'), os.path.join(src, 'cControl2_23.HistoryAndRelayGroups.vb')
    relays = enum_names(os.path.join(ral, 'modConsts.vb'), 'Relays')
    extra = ['RelayCode_' + r for r in relays] + ['RelayCode_AS_RELAY_%d' % i for i in range(1, 49)]
    extra += ['RelayCode_NATURAL', 'RelayCode_TUNNEL', 'RelayCode_SET_TEMPERATURE']
    # and the 4.0x controllers' relay names (cControl_403-409's GetRelayLanguageString: their modConsts.Relays)
    extra += ['RelayCode_' + r for p in ('015_Controller403Tables', '001_Controller405Tables', '002_Controller406Tables', '003_Controller408Tables',
              '004_Controller409Tables') for r in enum_names(os.path.join(root, p, 'src', 'modConsts.vb'), 'Relays')]
    extra += ['AnalogSensor_' + n for n in enum_names(os.path.join(ral, 'modConsts.vb'), 'AnalogSensorsCodes')]
    extra += ['DigitalSensorsCodes_' + n for n in enum_names(os.path.join(ral, 'modConsts.vb'), 'DigitalSensorsCodes')]
    extra += ['PP_Extension_Msg0', 'PP_Extension_Msg1']
    write(os.path.join(here, '..', 'src', 'LanguageFiles', 'Language223.CSV'), [
        ('Control', case_keys(c3, 'ControlMenuTables')),
        ('Device', case_keys(c3, 'DeviceMenuTables')),
        ('Management', case_keys(c3, 'ManageMenuTables')),
        ('Scale', case_keys(c3, 'ScaleMenuTables')),
        ('History', case_keys(c4, 'SetReferenceToHistoryCommand')),
        ('Test', case_keys(c4, 'TestMenuTables')),
        ('Service', case_keys(c4, 'ServiceMenuTables')),
        ('Installation', case_keys(c4, 'InstallMenuTables')),
    ], sorted(glob.glob(os.path.join(ral, '*.vb'))) +
       # the table parts and classes of the 4.0x, 4.09 and Pigs controllers built on cControl2_23
       sorted(f for p in ('001_Controller405Tables', '002_Controller406Tables', '003_Controller408Tables',
                          '004_Controller409Tables', '015_Controller403Tables', '017_PlatinumPigs')
              for f in glob.glob(os.path.join(root, p, 'src', '**', '*.vb'), recursive=True)) +
       sorted(glob.glob(os.path.join(root, '025_SolnoLio', 'src', 'cPlatinumTable*.vb'))) +
       sorted(glob.glob(os.path.join(src, 'cControl2_23*.vb')) + glob.glob(os.path.join(src, 'cControl_40*.vb'))) +
       [os.path.join(src, f) for f in ('cControl_PlatinumPigs.vb', 'cController.NestedTypesAndBaseControllers.vb')], extra)

    # LANGUAGE_AC.CSV: the AC2000 broiler and breeder (cControl_AC2000Broiler/Breeder): the menus and
    # table keys they select by (breeder-only items for type 3), the texts of 005 and 010, the On/Off
    # words of the main screen and a name for each relay function code the relay layout lists (0-59).
    bro, bre = os.path.join(src, 'cControl_AC2000Broiler.vb'), os.path.join(src, 'cControl_AC2000Breeder.vb')
    only = lambda f, sub, skip=(): [(k, '3') for k in case_keys(f, sub) if k not in skip and not k.startswith('Management ')]
    broiler = lambda sub: [k for k in case_keys(bro, sub) if 'Herd' not in k and 'Animal' not in k and not k.startswith('Management ')]
    write(os.path.join(here, '..', 'src', 'LanguageFiles', 'LANGUAGE_AC.CSV'), [
        ('Control', broiler('ControlMenuTables') + only(bre, 'ControlMenuTables')),
        ('Management', broiler('ManagmentMenuTables') + ['Poultry Count', ('Egg Inventory', '3')]),
        ('History', broiler('SetReferenceToHistoryCommand') + ['Last 100 Weight'] + only(bre, 'SetReferenceToHistoryCommand', ('Mortality',))),
        ('Test', broiler('TestMenuTables')),
        ('Calibration', broiler('CalibrationMenuTables')),
        ('Installation', broiler('InstallMenuTables')),
    ], sorted(glob.glob(os.path.join(root, '005_AC2000Broiler', 'src', '*.vb')) + glob.glob(os.path.join(root, '010_AC2000Breeder', 'src', '**', '*.vb'), recursive=True)) +
       [bro, bre], ['Ac2_On', 'Ac2_Off'], devices=['AC_RelayCode%d' % i for i in range(60)])

    # LANGUAGE_PLATINUM_PRO.CSV: the Platinum Pro family (cControl_PlatinumPro): the menus and tables
    # of PlatinumProTableFactory (the keys it registers a menu at a time, in its order), the texts of
    # 018 and of the controller's FarmNet files.
    pp = os.path.join(root, '018_PlatinumPro', 'src')
    factory = open(os.path.join(pp, 'PlatinumProTableFactory.vb'), encoding='utf-8-sig').read()
    # ControllerType's numbers: a member takes its given number, another member's, or the last plus one
    # (an alias may name a later member: a second pass settles it)
    members = re.findall(r'^[ \t]*(\w+)[ \t]*(?:=[ \t]*([\w.]+))?', re.sub(r"'.*", '', re.search(
        r'Enum ControllerType\b.*?\n(.*?)\n\s*End Enum', open(os.path.join(root, '024_DalnoMex', 'src', 'Enums.ControllerTypeAndAlarmSettings.vb'), encoding='utf-8-sig').read(), re.S).group(1)), re.M)
    types = {}
    for _ in range(2):
        last = -1
        for m, v in members:
            last = types[m] = int(v) if v and re.match(r'-?\d+$', v) else types.get(v.split('.')[-1], 0) if v else last + 1
    def offered(key, creator):
        # a creator that selects on the model with no Case Else makes its table only for the models
        # of the Cases that make one; a key registered in the Else of a model test, for those models
        body = re.search(r'Sub ' + creator + r'\(\)(.*?)End Sub', factory, re.S).group(1)
        if 'Select Case m_enumPaltinumType' in body and 'Case Else' not in body:
            return ','.join(str(types[t]) for case in re.findall(r'Case (ControllerType\..*?)\n(?=\s*(?:\'.*\n\s*)*m_objTable = New)', body)
                            for t in re.findall(r'ControllerType\.(\w+)', case))
        test = re.search(r'If ((?:m_enumPaltinumType <> ControllerType\.\w+(?: And )?)+) Then\s*\n[^\n]*\n\s*Else\s*\n[^\n]*"\[\w+\]->' + re.escape(key) + '"', factory)
        return ','.join(str(types[t]) for t in re.findall(r'ControllerType\.(\w+)', test.group(1))) if test else 'ALL'
    def factory_keys(menu):
        keys = []
        for k, creator in re.findall(r'Add\("\[' + menu.upper() + r'\]->([^"]+)", AddressOf (\w+)\)', factory):
            # an item no model gets is left out
            models = offered(k, creator)
            if k not in [x[0] for x in keys] and models: keys.append((k, models))
        return keys
    # Its base class (BasePlatinumController, cController.NestedTypesAndBaseControllers) and table
    # base (cPlatinumTable) ask for texts too; the hot key captions are keys handed to
    # m_listStrHotHeysCaptionKeys.
    sources = (sorted(f for f in glob.glob(os.path.join(pp, '**', '*'), recursive=True) if f.lower().endswith('.vb')) +
               sorted(glob.glob(os.path.join(root, '025_SolnoLio', 'src', 'cPlatinumTable*.vb'))) +
               sorted(glob.glob(os.path.join(src, 'cControl_PlatinumPro*.vb')) + glob.glob(os.path.join(src, 'frmRelaysLayout*.vb'))) +
               [os.path.join(src, f) for f in ('RelayTestFormLayout.vb', '_Cntrls_RelayTestContainer.vb', 'cController.NestedTypesAndBaseControllers.vb')])
    captions = [k for f in sources for k in re.findall(r'HotHeysCaptionKeys\.Add\([^,]+,\s*"(\w+)"\)', open(f, encoding='utf-8-sig', errors='replace').read())]
    # the names of the device groups the code asks the devices groups manager about: the
    # DeviceGroup_ rows (in key order, a group's ID is its row's place among them) name the groups
    groups = [k for f in sources for k in re.findall(r'(?:DeviceInGroupIsConnected|DevicesInGroup|DevicesConnectedInGroup|IsDeviceConnected|InstalledDevicesForGroup|MaxDevicesForGroup)\(\s*"(\w+)"', open(f, encoding='utf-8-sig', errors='replace').read())]
    captions += ['DeviceGroup_' + g for g in dict.fromkeys(groups)]
    # the names History Setup and History View give their columns (HistoryViewItem_ and the item of
    # cPlatinumProHistoryTable's lists, a sensor's items TEMP_SENSOR_, the record's index and day)
    items = re.findall(r'"([A-Z][A-Z0-9_]+)"', open(os.path.join(pp, 'cPlatinumProHistoryTable.vb'), encoding='utf-8-sig').read())
    items = [re.sub(r'^TEMP_\d+_', 'TEMP_SENSOR_', i) for i in items] + ['RecordIndex', 'GrowthDay']
    captions += ['HistoryViewItem_' + i for i in dict.fromkeys(items)]
    write(os.path.join(here, '..', 'src', 'LanguageFiles', 'LANGUAGE_PLATINUM_PRO.CSV'),
          [(m, factory_keys(m)) for m in ('Control', 'Device', 'Management', 'Scale', 'History', 'Test', 'Service', 'Installation')],
          sources, captions)

    widen(os.path.join(root, '017_PlatinumPigs', 'LanguageFiles', 'PP_PIGS_MENU.CSV'))
