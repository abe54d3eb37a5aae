-- Banco CRP0001: as filiais, com os dados fiscais e o certificado digital de cada uma.
CREATE TABLE Filial (Codigo INTEGER PRIMARY KEY, RazaoSocial TEXT, Documento TEXT, IE TEXT, IM TEXT, CertificadoBase64 TEXT, Certificado TEXT, CertificadoSenha TEXT, CertificadoA3 TEXT, CertificadoA3Senha TEXT);
