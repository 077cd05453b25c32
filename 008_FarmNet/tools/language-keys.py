#!/usr/bin/env python3
"""Writes LanguageFiles/Language.csv and Alarm.csv: every literal key the program's files ask of
Language(...) / Language_Alarm(...), tab separated as Utilities.Load_International_Msg reads them
(column 0 the key, then one column a language, all in plain English)."""
import re, glob, os
here = os.path.dirname(os.path.abspath(__file__))
src = os.path.join(here, '..', 'src')
keys = {'Language': set(), 'Language_Alarm': set()}
for f in glob.glob(os.path.join(src, '**', '*.vb'), recursive=True):
    text = open(f, encoding='utf-8-sig', errors='replace').read()
    for coll, key in re.findall(r'\b(Language_Alarm|Language)(?:\.Item)?\(\s*"([^"]+)"', text):
        keys[coll].add(key)
def english(key):
    words = re.sub(r'^COMMON_', '', key).replace('_', ' ')
    return re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', words).strip()
os.makedirs(os.path.join(src, 'LanguageFiles'), exist_ok=True)
for coll, name in (('Language', 'Language.csv'), ('Language_Alarm', 'Alarm.csv')):
    with open(os.path.join(src, 'LanguageFiles', name), 'w', encoding='utf-8', newline='\r\n') as out:
        for key in sorted(keys[coll]):
            out.write('\t'.join([key] + [english(key)] * 19) + '\n')
    print(name, len(keys[coll]))
