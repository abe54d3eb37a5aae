#!/usr/bin/env bash
# Cria o banco de exemplo do stand-in (GERAL.db, CUPOMSMART.db e CRP0001.db) na pasta dada
# (padrão: dados): o esquema de src/Banco, os dados de Exemplo.sql e, para a filial, um
# certificado A1 autoassinado novo, em PKCS#12 com a senha 1234.
set -e
pasta=${1:-dados}
aqui=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$pasta"
for banco in GERAL CUPOMSMART CRP0001; do
  rm -f "$pasta/$banco.db"
  sqlite3 "$pasta/$banco.db" < "$aqui/../../src/Banco/$banco.sql"
done
sqlite3 -cmd "ATTACH '$pasta/CUPOMSMART.db' AS CUPOMSMART" -cmd "ATTACH '$pasta/CRP0001.db' AS CRP0001" "$pasta/GERAL.db" < "$aqui/Exemplo.sql"
tmp=$(mktemp -d)
openssl req -x509 -newkey rsa:2048 -nodes -keyout "$tmp/chave.pem" -out "$tmp/cert.pem" -days 3650 \
  -subj "/CN=RESTAURANTE EXEMPLO LTDA:11444777000161" 2>/dev/null
openssl pkcs12 -export -inkey "$tmp/chave.pem" -in "$tmp/cert.pem" -out "$tmp/cert.pfx" -passout pass:1234 \
  -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
sqlite3 "$pasta/CRP0001.db" "UPDATE Filial SET CertificadoBase64 = '$(base64 -w0 "$tmp/cert.pfx")', CertificadoSenha = '1234' WHERE Codigo = 1"
rm -rf "$tmp"
