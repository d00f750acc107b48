#!/usr/bin/env bash
# Starts MariaDB if none runs, makes the database tkcard and its user tkcard, and loads the tables.
set -e
cd "$(dirname "$0")"
mysqladmin ping >/dev/null 2>&1 || service mariadb start >/dev/null
mysql <<'SQL'
CREATE DATABASE IF NOT EXISTS tkcard;
CREATE USER IF NOT EXISTS tkcard@localhost IDENTIFIED BY 'tkcard';
GRANT ALL ON tkcard.* TO tkcard@localhost;
SQL
mysql tkcard < TKCard.sql
