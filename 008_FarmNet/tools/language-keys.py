#!/usr/bin/env python3
"""Writes LanguageFiles/Language.csv and Alarm.csv: every literal key the program's files ask of
Language(...) / Language_Alarm(...), tab separated as Utilities.Load_International_Msg reads them
(column 0 the key, then one column a language, all in plain English)."""
import re, glob, os
here = os.path.dirname(os.path.abspath(__file__))
src = os.path.join(here, '..', 'src')
keys = {'Language': set(), 'Language_Alarm': set()}
designer = {}
texts = {}
files = glob.glob(os.path.join(src, '**', '*.vb'), recursive=True)
for f in files:
    text = open(f, encoding='utf-8-sig', errors='replace').read()
    for coll, key in re.findall(r'\b(Language_Alarm|Language)(?:\.Item)?\(\s*"([^"]+)"', text):
        keys[coll].add(key)
    # The designers' own texts: Me.<control>.<Text|ToolTipText> = "..."
    for ctl, prop, value in re.findall(r'Me\.(\w+)\.(Text|ToolTipText) = "([^"]+)"', text):
        designer[(ctl, prop)] = value
for f in files:
    text = open(f, encoding='utf-8-sig', errors='replace').read()
    # <control>.<Text|ToolTipText> = Language("KEY"): the key's English is the designer's text.
    for ctl, prop, key in re.findall(r'(\w+)\.(Text|ToolTipText) = (?:CStr\()?Language(?:\.Item)?\("([^"]+)"\)\)?\s*$', text, re.M):
        if key in texts or ctl == 'Me':
            continue
        value = designer.get((ctl, prop), '')
        # A designer default ("ToolStripButton3", "Label3") says nothing: the control's name does.
        if value == '' or re.match(r'^(ToolStrip\w*|Label|Button|CheckBox|GroupBox)\d+$', value):
            name = re.sub(r'^(btn|lbl|chk|cmd|txt|grp|frm|opt|mnu)', '', ctl)
            name = re.sub(r'ToolStripMenuItem\d*$', '', name)
            value = re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', name).replace('_', ' ').strip()
        texts[key] = value.replace('&&', '&').replace('&', '')
# The sensors server's answers: Language("COMMON_WCF_" & error code name) (frmSensorsDBServiceRegister).
codes = open(os.path.join(here, '..', '..', '026_SensorsDBManager', 'src', 'clsSensorDBManager.8.vb'), encoding='utf-8-sig').read()
keys['Language'].update('COMMON_WCF_' + c for c in re.findall(r'^\s*(Err_\w+) = -', codes, re.M))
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
