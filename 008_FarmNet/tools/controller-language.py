#!/usr/bin/env python3
"""Writes a controller's language file (LanguageFiles/LANGUAGE_*.CSV, tab separated): the menu rows
clsControllerMenu reads (header: key, the language columns, attributes in columns 26-36; one
Menu_Item row a menu and a table, English the key the controller class selects by) up to
END_OF_MENU_ITEMS, then the texts cController.ReadCSV loads: every key the controller's tables ask
of Language(...), a key built by appending a number with the numbers 0-15."""
import re, glob, os, sys
# the language columns by their Lang values (1-17): the program selects the ten first and Arabic to
# Italian (modMain takes ALL as Arabic; clsXML gives French for English)
LANGS = ["english", "spanish", "polish", "chinese", "hebrew", "russian", "portuguese", "japanese", "korean", "Romanian",
         "END_OF_LANGUAGE", "ALL", "Arabic", "Czech", "French", "German", "Italian"]
ATTRS = ["menuid", "parentmenuid", "menulevel", "menuorder", "orderforversion", "orderformode",
         "controllerversion", "controllermode", "iconid", "andup", "controllertype"]
WIDTH = 37
# the texts written from their callers of keys that would read as the key and a number (texts.tsv)
TEXTS = {}
for line in open(os.path.join(os.path.dirname(os.path.abspath(__file__)), 'texts.tsv'), encoding='utf-8'):
    k, e, where = (line.rstrip('\n').split('\t') + ['', ''])[:3]
    if not line.startswith('#') and where in ('', 'controllers'): TEXTS[k] = e

def english(k):
    if k in TEXTS: return TEXTS[k]
    # 0 is Off / No and 1 On / Yes, whatever the key's word order (DalnoMex ON_OFF, YES_NO); the
    # AC2000's Ac2_Yes_No0 is its Yes (Configuration shows it for an empty house of 1)
    m = re.match(r'.*_(OFF_ON|NO_YES|ON_OFF|YES_NO)(\d+)$', k, re.I)
    if m:
        i = int(m.group(2)); words = m.group(1).title().split('_')
        if not k.startswith('Ac2'): words = ['Off', 'On'] if 'ON' in m.group(1).upper() else ['No', 'Yes']
        return words[i] if i < 2 else ''
    if k.startswith('RelayCode_'): return k[10:].replace('_', ' ')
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

def write(out, menus, sources, extra=(), ctype='ALL', words=r'(?:Language|LangCollection)', devices=()):
    rows = []
    head = ['key'] + LANGS + [''] * (26 - 1 - len(LANGS)) + ATTRS
    rows.append(head)
    menuid = 0
    for order, menu in enumerate(menus, 1):
        # a menu given as (name, items, type) is offered, with its items, to that controller type only
        menu, items, mtype = menu if len(menu) == 3 else menu + (ctype,)
        menuid += 1; parent = menuid
        rows.append(['Menu_Item_%d' % parent] + [menu] * len(LANGS) + [''] * (26 - 1 - len(LANGS)) +
                    [str(parent), '0', '0', str(order), '0', '0', 'ALL', 'ALL', '0', '', mtype])
        for sub, item in enumerate(items, 1):
            menuid += 1
            # an item given as (name, type) is offered to that controller type only
            item, itype = item if isinstance(item, tuple) else (item, mtype)
            rows.append(['Menu_Item_%d' % menuid] + [item] * len(LANGS) + [''] * (26 - 1 - len(LANGS)) +
                        [str(menuid), str(parent), '1', str(sub), '0', '0', 'ALL', 'ALL', '0', '', itype])
    rows.append(['END_OF_MENU_ITEMS'])
    # the AC family's device names (relay functions by code) stand between these marks
    if devices:
        rows += [['START_OF_DEVICE_GROUP']] + [[k] + [english(k)] * 19 for k in devices] + [['END_OF_DEVICE_GROUP']]
    keys = {}
    for f in sources:
        t = open(f, encoding='utf-8-sig', errors='replace').read()
        for k in re.findall(r'\b' + words + r'(?:\.Item)?\(\s*"([A-Za-z0-9_. ]+)"\s*\)', t): keys[k] = None
        for k in re.findall(r'\b' + words + r'(?:\.Item)?\(\s*"([A-Za-z0-9_]+)"\s*[&+]', t):
            if not k.startswith('Alarm_List_'):
                for i in range(16): keys[k + str(i)] = None
        # the keys of a list of literals whose items are asked for (Language.Item(list.Item(i)))
        for var, body in re.findall(r'\b(\w+)\s+As\s+New\s+List\(Of\s+String\)\(New\s+String\(\)\s*\{(.*?)\}', t, re.S):
            if re.search(r'\b' + words + r'(?:\.Item)?\(\s*' + var + r'(?:\.Item)?\(', t):
                for k in re.findall(r'"([A-Za-z0-9_]+)"', body): keys[k] = None
        # a key built from a name that holds a literal (Dim s_col As String = "..._Col": Language(s_col & i))
        for var, k in re.findall(r'\b(\w+)(?:\s+As\s+String)?\s*=\s*"([A-Za-z0-9_]+)"', t):
            if re.search(r'\b' + words + r'(?:\.Item)?\(\s*' + var + r'\s*&', t):
                for i in range(16): keys[k + str(i)] = None
        for k in re.findall(r'"(HK_[A-Za-z0-9_]+)"', t): keys[k] = None
        # a key named by an enum member (Language(Vent_Mode.MinimumVent.ToString))
        for k in re.findall(r'\b' + words + r'(?:\.Item)?\(\s*[A-Z]\w*\.([A-Z]\w*)\.ToString(?:\(\))?\s*\)', t): keys[k] = None
        # the hot key captions the controller lists (m_listStrHotHeysCaptionKeys)
        for k in re.findall(r'HotHeysCaptionKeys\.Add\([^,]+,\s*"(\w+)"\)', t): keys[k] = None
    for k in extra: keys[k] = None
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
    # 022 and cControl2_82 (and its base BasePlatinumController in cController.12: the hot key
    # headers) and of the SolnoLio bases the 022 tables inherit (history headers...), and the relay
    # names.
    rfs6 = os.path.join(fn, 'cControl_RFS6.vb')
    p282 = os.path.join(fn, 'cControl2_82.vb')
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
       sorted(glob.glob(os.path.join(root, '022_Belrirel', 'src', '**', '*.vb'), recursive=True)) + [p282, os.path.join(fn, 'cController.12.vb')] +
       sorted(f for n in ('cPlatinumTable*', 'cPlatinumHistoryBaseClass*', 'PlatinumHistoryMessages', 'SensorHistory', 'HistoryPropertyBaseTable')
              for f in glob.glob(os.path.join(root, '025_SolnoLio', 'src', n + '.vb'))),
       # the relay names cControl2_82.GetRelayLanguageString asks for: a Belrirel.modConsts.Relays
       # member's, or AS_RELAY_1 to 40 (codes 146-185)
       ['RelayCode_' + r for r in enum_names(os.path.join(root, '022_Belrirel', 'src', 'modConsts.vb'), 'Relays')] +
       ['RelayCode_AS_RELAY_%d' % i for i in range(1, 41)],
       ctype='5', words=anywords)

    # Language223.CSV: the Platinum 2.23 family (and the 4.0x/4.09/Pigs classes built on cControl2_23):
    # the menus and table keys cControl2_23 opens, the texts of their tables and classes, the
    # hot key captions and a RelayCode_ name for each Ralsator.modConsts.Relays member.
    src = os.path.join(root, '008_FarmNet', 'src')
    ral = os.path.join(root, '021_Ralsator', 'src')
    c3, c4 = os.path.join(src, 'cControl2_23.3.vb'), os.path.join(src, 'cControl2_23.4.vb')
    relays = enum_names(os.path.join(ral, 'modConsts.vb'), 'Relays')
    extra = ['RelayCode_' + r for r in relays] + ['RelayCode_AS_RELAY_%d' % i for i in range(1, 49)]
    extra += ['RelayCode_NATURAL', 'RelayCode_TUNNEL', 'RelayCode_SET_TEMPERATURE']
    extra += ['AnalogSensor_' + n for n in enum_names(os.path.join(ral, 'modConsts.vb'), 'AnalogSensorsCodes')]
    extra += ['DigitalSensorsCodes_' + n for n in enum_names(os.path.join(ral, 'modConsts.vb'), 'DigitalSensorsCodes')]
    extra += ['PP_Extension_Msg0', 'PP_Extension_Msg1']
    extra += ['HouseDimention_' + n for n in enum_names(os.path.join(root, '024_DalnoMex', 'src', 'Generic_Types.vb'), 'HouseDimention')]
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
       [os.path.join(src, f) for f in ('2.23_Control.vb', 'Controll.Specification.409.vb', 'cControl_PlatinumPigs.vb', 'cController.12.vb')], extra)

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
        r'Enum ControllerType\b.*?\n(.*?)\n\s*End Enum', open(os.path.join(root, '024_DalnoMex', 'src', 'Enums.2.vb'), encoding='utf-8-sig').read(), re.S).group(1)), re.M)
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
    # Its base class (BasePlatinumController, cController.12) and table base (cPlatinumTable) ask
    # for texts too; the hot key captions are keys handed to m_listStrHotHeysCaptionKeys.
    sources = (sorted(f for f in glob.glob(os.path.join(pp, '**', '*'), recursive=True) if f.lower().endswith('.vb')) +
               sorted(glob.glob(os.path.join(root, '025_SolnoLio', 'src', 'cPlatinumTable*.vb'))) +
               sorted(glob.glob(os.path.join(src, 'cControl_PlatinumPro*.vb')) + glob.glob(os.path.join(src, 'frmRelaysLayout*.vb'))) +
               [os.path.join(src, f) for f in ('RelayTestFormLayout.vb', '_Cntrls_RelayTestContainer.vb', 'cController.12.vb')])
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
