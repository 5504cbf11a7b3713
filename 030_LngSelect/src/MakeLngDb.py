#!/usr/bin/env python3
"""Builds Lng.db (table lng(ID, EN, DE)) from the text file Lng.tsv: ID<TAB>EN<TAB>DE, one header line.
Usage: python3 MakeLngDb.py Lng.tsv Lng.db"""
import os, sqlite3, sys

src, dst = sys.argv[1], sys.argv[2]
with open(src, encoding='utf-8') as f:
    rows = [line.rstrip('\r\n').split('\t') for line in f.readlines()[1:] if line.strip()]
if os.path.exists(dst):
    os.remove(dst)
con = sqlite3.connect(dst)
con.execute('create table lng (ID integer primary key, EN text, DE text)')
con.executemany('insert into lng (ID, EN, DE) values (?, ?, ?)', rows)
con.commit()
con.close()
