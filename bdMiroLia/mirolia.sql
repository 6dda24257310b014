-- The program's own database (MariaDB/MySQL): the mirolia schema of miroliaEntities.ssdl, its app user and the rows the program needs to start.
CREATE DATABASE mirolia CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
CREATE USER IF NOT EXISTS 'mirolia'@'localhost' IDENTIFIED BY 'mirolia';
CREATE USER IF NOT EXISTS 'mirolia'@'127.0.0.1' IDENTIFIED BY 'mirolia';
GRANT ALL PRIVILEGES ON mirolia.* TO 'mirolia'@'localhost';
GRANT ALL PRIVILEGES ON mirolia.* TO 'mirolia'@'127.0.0.1';
USE mirolia;
SET NAMES utf8mb4;
CREATE TABLE autores (
  idAutores int NOT NULL AUTO_INCREMENT,
  Codigo varchar(50) NOT NULL,
  Nombre varchar(100),
  Apellidos varchar(150),
  OrdenListado varchar(255),
  FechaNacimiento datetime,
  FechaFallecimiento datetime,
  idSexo int,
  idNacionalidad int,
  Fecha datetime NOT NULL,
  PRIMARY KEY (idAutores)
) ENGINE=InnoDB;
CREATE TABLE obras (
  idObras int NOT NULL AUTO_INCREMENT,
  idAutor int NOT NULL,
  Codigo varchar(50) NOT NULL,
  TituloOriginal varchar(255),
  idIdioma int,
  PRIMARY KEY (idObras),
  CONSTRAINT FK_obras_autores FOREIGN KEY (idAutor) REFERENCES autores (idAutores)
) ENGINE=InnoDB;
CREATE TABLE obrasversion (
  idObrasVersion int NOT NULL AUTO_INCREMENT,
  idObra int NOT NULL,
  CodigoNuevo varchar(50),
  CodigoAntiguo varchar(20),
  Titulo varchar(253),
  Idioma int,
  DosCanales tinyint(1) NOT NULL DEFAULT 0,
  FeRecomendada datetime,
  PRIMARY KEY (idObrasVersion),
  CONSTRAINT FK_obrasversion_obras FOREIGN KEY (idObra) REFERENCES obras (idObras)
) ENGINE=InnoDB;
CREATE TABLE colecciones (
  idColeccion int NOT NULL AUTO_INCREMENT,
  Codigo varchar(50),
  Descripcion varchar(255),
  idTipo int NOT NULL,
  PRIMARY KEY (idColeccion)
) ENGINE=InnoDB;
CREATE TABLE obrascolecciones (
  idObraColeccion int NOT NULL AUTO_INCREMENT,
  idObra int NOT NULL,
  idColeccion int NOT NULL,
  Orden int NOT NULL,
  PRIMARY KEY (idObraColeccion),
  CONSTRAINT FK_obrascolecciones_obras FOREIGN KEY (idObra) REFERENCES obras (idObras),
  CONSTRAINT FK_obrascolecciones_colecciones FOREIGN KEY (idColeccion) REFERENCES colecciones (idColeccion)
) ENGINE=InnoDB;
CREATE TABLE autorescolecciones (
  idAutorColeccion int NOT NULL AUTO_INCREMENT,
  idAutor int NOT NULL,
  idColeccion int NOT NULL,
  PRIMARY KEY (idAutorColeccion),
  CONSTRAINT FK_autorescolecciones_autores FOREIGN KEY (idAutor) REFERENCES autores (idAutores),
  CONSTRAINT FK_autorescolecciones_colecciones FOREIGN KEY (idColeccion) REFERENCES colecciones (idColeccion)
) ENGINE=InnoDB;
CREATE TABLE coleccionescolecciones (
  idColeccionColeccion int NOT NULL AUTO_INCREMENT,
  idColeccionPadre int NOT NULL,
  idColeccionHijo int NOT NULL,
  PRIMARY KEY (idColeccionColeccion),
  CONSTRAINT FK_coleccionescolecciones_colecciones FOREIGN KEY (idColeccionHijo) REFERENCES colecciones (idColeccion),
  CONSTRAINT FK_coleccionescolecciones_colecciones1 FOREIGN KEY (idColeccionPadre) REFERENCES colecciones (idColeccion)
) ENGINE=InnoDB;
CREATE TABLE generos (
  idGeneros int NOT NULL AUTO_INCREMENT,
  idObra int NOT NULL,
  idGenero int NOT NULL,
  PRIMARY KEY (idGeneros),
  CONSTRAINT FK_generos_obras FOREIGN KEY (idObra) REFERENCES obras (idObras)
) ENGINE=InnoDB;
CREATE TABLE enlacesexternosautores (
  idEnlaceExternoAutor int NOT NULL AUTO_INCREMENT,
  idAutor int NOT NULL,
  Url varchar(500),
  PRIMARY KEY (idEnlaceExternoAutor),
  CONSTRAINT FK_enlacesexternosautores_autores FOREIGN KEY (idAutor) REFERENCES autores (idAutores)
) ENGINE=InnoDB;
CREATE TABLE ficheros (
  idFichero int NOT NULL AUTO_INCREMENT,
  Binario longblob,
  PRIMARY KEY (idFichero)
) ENGINE=InnoDB;
CREATE TABLE gruposenumeraciones (
  idGrupoEnumeracion int NOT NULL AUTO_INCREMENT,
  Grupo varchar(50) NOT NULL,
  Descripcion varchar(255),
  Oculto tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (idGrupoEnumeracion)
) ENGINE=InnoDB;
CREATE TABLE eventos (
  idEventos int NOT NULL AUTO_INCREMENT,
  Descripcion varchar(255),
  Accion int,
  idAutor int,
  idObra int,
  idColeccion int,
  Url varchar(500),
  PRIMARY KEY (idEventos)
) ENGINE=InnoDB;
CREATE TABLE menus (
  idMenus int NOT NULL AUTO_INCREMENT,
  idMenuPadre int,
  idGrupoMenu int,
  Texto varchar(100) NOT NULL,
  Accion varchar(255) NOT NULL,
  MostrarEnPanel tinyint(1) NOT NULL DEFAULT 0,
  Orden int NOT NULL,
  idPermiso int,
  PRIMARY KEY (idMenus)
) ENGINE=InnoDB;
CREATE TABLE gruposmenus (
  idGrupoMenu int NOT NULL AUTO_INCREMENT,
  Descripcion varchar(100),
  PRIMARY KEY (idGrupoMenu)
) ENGINE=InnoDB;
CREATE TABLE gruposusuarios (
  idGrupo int NOT NULL AUTO_INCREMENT,
  Descripcion varchar(100),
  idGrupoMenu int NOT NULL,
  PRIMARY KEY (idGrupo)
) ENGINE=InnoDB;
CREATE TABLE permisos (
  idPermiso int NOT NULL AUTO_INCREMENT,
  CodigoPermiso varchar(50) NOT NULL,
  Descripcion varchar(255),
  PRIMARY KEY (idPermiso)
) ENGINE=InnoDB;
CREATE TABLE autorizacionesusuarios (
  idAutorizacionUsuario int NOT NULL AUTO_INCREMENT,
  idPermiso int NOT NULL,
  idUsuario int NOT NULL,
  PermitirConsultas tinyint(1) NOT NULL DEFAULT 0,
  PermitirNuevos tinyint(1) NOT NULL DEFAULT 0,
  PermitirModificaciones tinyint(1) NOT NULL DEFAULT 0,
  PermitirEliminaciones tinyint(1) NOT NULL DEFAULT 0,
  OtrosPermisos tinyint(1) NOT NULL DEFAULT 0,
  PermitirImpresiones tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (idAutorizacionUsuario),
  CONSTRAINT FK_autorizacionesusuarios_permisos FOREIGN KEY (idPermiso) REFERENCES permisos (idPermiso)
) ENGINE=InnoDB;
CREATE TABLE autorizacionesgrupos (
  idAutorizacionGrupo int NOT NULL AUTO_INCREMENT,
  idPermiso int NOT NULL,
  idGrupo int NOT NULL,
  PermitirConsultas tinyint(1) NOT NULL DEFAULT 0,
  PermitirNuevos tinyint(1) NOT NULL DEFAULT 0,
  PermitirModificaciones tinyint(1) NOT NULL DEFAULT 0,
  PermitirEliminaciones tinyint(1) NOT NULL DEFAULT 0,
  OtrosPermisos tinyint(1) NOT NULL DEFAULT 0,
  PermitirImpresiones tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (idAutorizacionGrupo),
  CONSTRAINT FK_autorizacionesgrupos_permisos FOREIGN KEY (idPermiso) REFERENCES permisos (idPermiso)
) ENGINE=InnoDB;
CREATE TABLE capitulos (
  idCapitulos int NOT NULL AUTO_INCREMENT,
  idObrasVersion int NOT NULL,
  Orden int NOT NULL,
  CodigoCapituloNuevo varchar(50),
  ISBN varchar(20),
  Titulo varchar(255),
  Obsoleto tinyint(1) NOT NULL DEFAULT 0,
  idFicheroHTML int,
  idFicheroRTF int,
  PRIMARY KEY (idCapitulos),
  CONSTRAINT FK_capitulos_obrasversion FOREIGN KEY (idObrasVersion) REFERENCES obrasversion (idObrasVersion),
  CONSTRAINT FK_capitulos_ficheros FOREIGN KEY (idFicheroHTML) REFERENCES ficheros (idFichero),
  CONSTRAINT FK_capitulos_ficheros1 FOREIGN KEY (idFicheroRTF) REFERENCES ficheros (idFichero)
) ENGINE=InnoDB;
CREATE TABLE enumeraciones (
  idEnumeracion int NOT NULL AUTO_INCREMENT,
  idGrupoEnumeracion int NOT NULL,
  Codigo varchar(100) NOT NULL,
  Descripcion varchar(255),
  ValorAlfabetico1 varchar(255),
  ValorAlfabeticoLargo longtext,
  ValorNumerico int,
  PRIMARY KEY (idEnumeracion),
  CONSTRAINT FK_enumeraciones_gruposenumeraciones FOREIGN KEY (idGrupoEnumeracion) REFERENCES gruposenumeraciones (idGrupoEnumeracion)
) ENGINE=InnoDB;
CREATE TABLE usuarios (
  idUsuario int NOT NULL AUTO_INCREMENT,
  Usuario varchar(50) NOT NULL,
  SHA1Passwd varchar(40) NOT NULL,
  Nombre varchar(100),
  idGrupo int NOT NULL,
  idGrupobd int NOT NULL,
  idTema int,
  PRIMARY KEY (idUsuario),
  CONSTRAINT FK_usuarios_gruposusuarios FOREIGN KEY (idGrupo) REFERENCES gruposusuarios (idGrupo),
  CONSTRAINT FK_usuarios_enumeraciones FOREIGN KEY (idTema) REFERENCES enumeraciones (idEnumeracion)
) ENGINE=InnoDB;
INSERT INTO gruposmenus (idGrupoMenu, Descripcion) VALUES (1, 'Menú principal');
INSERT INTO gruposusuarios (idGrupo, Descripcion, idGrupoMenu) VALUES (1, 'ADMINISTRADORES', 1);
-- Password "admin": SHA1Passwd is the SHA-1 of 'GarsaNor.admin' in lower-case hex.
INSERT INTO usuarios (idUsuario, Usuario, SHA1Passwd, Nombre, idGrupo, idGrupobd, idTema) VALUES (1, 'admin', '3c62ae16b117e295418955c3b06e9d13e1aa4abb', 'Administrador', 1, 1, NULL);
INSERT INTO permisos (idPermiso, CodigoPermiso, Descripcion) VALUES
(1, 'AP.AUTORES', 'Autores'), (2, 'AP.OBRAS', 'Obras'), (3, 'AP.OBRASVERSION', 'Versiones de obras'), (4, 'AP.CAPITULOS', 'Capítulos'),
(5, 'AP.COLECCIONES', 'Colecciones'), (6, 'AP.EVENTOS', 'Eventos'), (7, 'AP.PERMISOS', 'Permisos'), (8, 'AP.USUARIOS', 'Usuarios'),
(9, 'AP.GRUPOUSUARIOS', 'Grupo de usuarios'), (10, 'AP.GRUPOSUSUARIOS', 'Grupos de usuarios'), (11, 'AP.ENUMERACIONES', 'Enumeraciones'),
(12, 'AP.GRUPOSENUMERACIONES', 'Grupos de enumeraciones');
INSERT INTO autorizacionesgrupos (idPermiso, idGrupo, PermitirConsultas, PermitirNuevos, PermitirModificaciones, PermitirEliminaciones, OtrosPermisos, PermitirImpresiones)
SELECT idPermiso, 1, 1, 1, 1, 1, 1, 1 FROM permisos;
-- Panel groups have an empty Accion; their entries point at them through idMenuPadre.
INSERT INTO menus (idMenus, idMenuPadre, idGrupoMenu, Texto, Accion, MostrarEnPanel, Orden, idPermiso) VALUES
(1, NULL, 1, 'Catálogo', '', 1, 1, NULL),
(2, NULL, 1, 'Administración', '', 1, 2, NULL),
(3, 1, NULL, 'Autores', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucAutores', 1, 1, 1),
(4, 1, NULL, 'Obras', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucObras', 1, 2, 2),
(5, 1, NULL, 'Versiones', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucObraVersiones', 1, 3, 3),
(6, 1, NULL, 'Capítulos', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucCapitulos', 1, 4, 4),
(7, 1, NULL, 'Colecciones', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucColecciones', 1, 5, 5),
(8, 1, NULL, 'Eventos', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucEventos', 1, 6, 6),
(9, 2, NULL, 'Usuarios', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucUsuarios', 1, 1, 8),
(10, 2, NULL, 'Grupos de usuarios', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucGruposUsuarios', 1, 2, 10),
(11, 2, NULL, 'Permisos', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucPermisos', 1, 3, 7),
(12, 2, NULL, 'Enumeraciones', 'CLASE=tsWPF.ApLineas;SUB=AbrirUcL;PAR=GestionMirolia.ucGruposEnumeraciones', 1, 4, 12),
(13, 2, NULL, 'Cambio de contraseña', 'CLASE=tsWPF.ApCabLin;PAR=ucCambioContrasenna', 1, 5, NULL);
INSERT INTO gruposenumeraciones (idGrupoEnumeracion, Grupo, Descripcion, Oculto) VALUES
(1, 'CONF', 'Configuración', 1), (2, 'ACCION', 'Acciones de los eventos', 1), (3, 'SEXO', 'Sexo', 0), (4, 'NACIONALIDAD', 'Nacionalidades', 0),
(5, 'IDIOMA', 'Idiomas', 0), (6, 'GENEROS', 'Géneros', 0), (7, 'TIPCOL', 'Tipos de colección', 0), (8, 'TEMAS', 'Temas', 0);
INSERT INTO enumeraciones (idGrupoEnumeracion, Codigo, Descripcion, ValorAlfabetico1, ValorAlfabeticoLargo, ValorNumerico) VALUES
(1, 'CONF.URLALWCF', 'Dirección del servicio de ficheros', NULL, 'http://localhost:8733/ServiciosMiroLia', NULL),
(1, 'CONF.URLMIROLIA', 'Dirección de la web', NULL, 'http://localhost/mirolia/', NULL),
(1, 'CONF.URLCAP', 'Dirección de la página de un capítulo', NULL, 'http://localhost/mirolia/Capitulo.aspx?o=', NULL),
(2, 'ACCION.IRAAUTOR', 'Ir al autor', NULL, NULL, NULL),
(2, 'ACCION.IRAOBRA', 'Ir a la obra', NULL, NULL, NULL),
(2, 'ACCION.IRACOLECCION', 'Ir a la colección', NULL, NULL, NULL),
(2, 'ACCION.IRAURL', 'Ir a la dirección', NULL, NULL, NULL),
(3, 'SEXO.H', 'Hombre', NULL, NULL, NULL),
(3, 'SEXO.M', 'Mujer', NULL, NULL, NULL),
(4, 'NACIONALIDAD.ES', 'Española', NULL, NULL, NULL),
(4, 'NACIONALIDAD.GB', 'Británica', NULL, NULL, NULL),
(4, 'NACIONALIDAD.FR', 'Francesa', NULL, NULL, NULL),
(5, 'IDIOMA.ES', 'Español', NULL, NULL, 1),
(5, 'IDIOMA.EN', 'Inglés', NULL, NULL, 2),
(5, 'IDIOMA.FR', 'Francés', NULL, NULL, 3),
(6, 'GENEROS.NOVELA', 'Novela', NULL, NULL, NULL),
(6, 'GENEROS.POESIA', 'Poesía', NULL, NULL, NULL),
(6, 'GENEROS.TEATRO', 'Teatro', NULL, NULL, NULL),
(6, 'GENEROS.ENSAYO', 'Ensayo', NULL, NULL, NULL),
(7, 'TIPCOL.NORMAL', 'NORMAL', NULL, NULL, NULL),
(7, 'TIPCOL.ORDENADA', 'ORDENADA', NULL, NULL, NULL),
(8, 'TEMAS.OFFICE2013', 'Office 2013', 'Office2013', NULL, NULL),
(8, 'TEMAS.SEVEN', 'Seven', 'Seven', NULL, NULL),
(8, 'TEMAS.VS2010', 'Visual Studio 2010', 'VS2010', NULL, NULL),
(8, 'TEMAS.METROPOLISDARK', 'Metropolis Dark', 'MetropolisDark', NULL, NULL);
