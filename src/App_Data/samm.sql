-- Esquema y datos iniciales de la base del sitio (SQLite); la base se crea desde aquí si falta.
create table gen_empresa (id integer primary key, empresa text not null, id_empresaPadre integer);
create table seg_rol (id integer primary key, rol text not null);
create table seg_usuario (id integer primary key, usuario text not null, id_rol integer not null, id_empresa integer not null);
create table seg_permiso (id_rol integer not null, funcionalidad text not null, accion text not null);
create table gen_registroPorDefecto (uid text primary key);
create table gui_funcionalidad (id integer primary key, id_tipofuncionalidad integer not null, id_funcionalidad integer, nombreControl text not null, orden integer not null default 0);
create table rep_categoria (id integer primary key, uid text not null, categoria text not null, categoria_codigo text not null, id_empresa integer not null,
    active integer not null default 1, fechaCreacion text not null, fechaModificacion text not null, id_usuarioCreacion integer not null, id_usuarioModificacion integer not null);
create table rep_reporte (id integer primary key, uid text not null, reporte text not null, reporte_codigo text not null, id_empresa integer not null,
    active integer not null default 1, fechaCreacion text not null, fechaModificacion text not null, id_usuarioCreacion integer not null, id_usuarioModificacion integer not null);
create table rep_campoReporte (id integer primary key, uid text not null, campoReporte text not null, campoReporte_codigo text not null,
    active integer not null default 1, fechaCreacion text not null, fechaModificacion text not null, id_usuarioCreacion integer not null, id_usuarioModificacion integer not null);
create table rep_opcionReporte (id integer primary key, uid text not null, opcionReporte text not null, opcionReporte_codigo text not null,
    active integer not null default 1, fechaCreacion text not null, fechaModificacion text not null, id_usuarioCreacion integer not null, id_usuarioModificacion integer not null);

insert into gen_empresa values (1, 'Corporación', null), (2, 'Sucursal Norte', 1);
insert into seg_rol values (1, 'Administrador'), (2, 'Consulta');
insert into seg_usuario values (1, 'admin (Sucursal Norte)', 1, 2), (2, 'consulta (Sucursal Norte)', 2, 2), (3, 'admin (Corporación)', 1, 1);
insert into seg_permiso values
  (1, 'rep_categoria', 'buscar'),
  (1, 'rep_categoria', 'crear'),
  (1, 'rep_categoria', 'editar'),
  (1, 'rep_categoria', 'eliminar'),
  (1, 'rep_categoria', 'duplicar'),
  (1, 'rep_categoria', 'imprimir'),
  (1, 'rep_categoria', 'exportar'),
  (1, 'rep_categoria', 'compartir'),
  (2, 'rep_categoria', 'buscar'),
  (1, 'rep_reporte', 'buscar'),
  (1, 'rep_reporte', 'crear'),
  (1, 'rep_reporte', 'editar'),
  (1, 'rep_reporte', 'eliminar'),
  (1, 'rep_reporte', 'duplicar'),
  (1, 'rep_reporte', 'imprimir'),
  (1, 'rep_reporte', 'exportar'),
  (1, 'rep_reporte', 'compartir'),
  (2, 'rep_reporte', 'buscar'),
  (1, 'rep_campoReporte', 'buscar'),
  (1, 'rep_campoReporte', 'crear'),
  (1, 'rep_campoReporte', 'editar'),
  (1, 'rep_campoReporte', 'eliminar'),
  (1, 'rep_campoReporte', 'duplicar'),
  (1, 'rep_campoReporte', 'imprimir'),
  (1, 'rep_campoReporte', 'exportar'),
  (1, 'rep_campoReporte', 'compartir'),
  (2, 'rep_campoReporte', 'buscar'),
  (1, 'rep_opcionReporte', 'buscar'),
  (1, 'rep_opcionReporte', 'crear'),
  (1, 'rep_opcionReporte', 'editar'),
  (1, 'rep_opcionReporte', 'eliminar'),
  (1, 'rep_opcionReporte', 'duplicar'),
  (1, 'rep_opcionReporte', 'imprimir'),
  (1, 'rep_opcionReporte', 'exportar'),
  (1, 'rep_opcionReporte', 'compartir'),
  (2, 'rep_opcionReporte', 'buscar');
insert into gui_funcionalidad values (1, 3, null, 'rep_categoria', 0), (2, 1, 1, 'rep_categoria', 1), (3, 3, null, 'rep_reporte', 0), (4, 1, 3, 'rep_reporte', 1), (5, 3, null, 'rep_campoReporte', 0), (6, 1, 5, 'rep_campoReporte', 1), (7, 3, null, 'rep_opcionReporte', 0), (8, 1, 7, 'rep_opcionReporte', 1);
insert into rep_categoria (uid, categoria, categoria_codigo, id_empresa, active, fechaCreacion, fechaModificacion, id_usuarioCreacion, id_usuarioModificacion) values
  ('cat-0001', 'Ventas', 'CAT01', 2, 1, '2026-01-01 08:00:00.000', '2026-01-01 08:00:00.000', 1, 1),
  ('cat-0002', 'Compras', 'CAT02', 2, 1, '2026-01-02 08:00:00.000', '2026-01-02 08:00:00.000', 1, 1),
  ('cat-0003', 'Inventario', 'CAT03', 2, 1, '2026-01-03 08:00:00.000', '2026-01-03 08:00:00.000', 1, 1),
  ('cat-0004', 'Cartera', 'CAT04', 2, 1, '2026-01-04 08:00:00.000', '2026-01-04 08:00:00.000', 1, 1),
  ('cat-0005', 'Nómina', 'CAT05', 2, 1, '2026-01-05 08:00:00.000', '2026-01-05 08:00:00.000', 1, 1),
  ('cat-0006', 'Contabilidad', 'CAT06', 2, 1, '2026-01-06 08:00:00.000', '2026-01-06 08:00:00.000', 1, 1),
  ('cat-0007', 'Producción', 'CAT07', 2, 1, '2026-01-07 08:00:00.000', '2026-01-07 08:00:00.000', 1, 1),
  ('cat-0008', 'Calidad', 'CAT08', 2, 1, '2026-01-08 08:00:00.000', '2026-01-08 08:00:00.000', 1, 1),
  ('cat-0009', 'Mantenimiento', 'CAT09', 2, 1, '2026-01-09 08:00:00.000', '2026-01-09 08:00:00.000', 1, 1),
  ('cat-0010', 'Logística', 'CAT10', 2, 1, '2026-01-10 08:00:00.000', '2026-01-10 08:00:00.000', 1, 1),
  ('cat-0011', 'Tesorería', 'CAT11', 2, 1, '2026-01-11 08:00:00.000', '2026-01-11 08:00:00.000', 1, 1),
  ('cat-0012', 'Presupuesto', 'CAT12', 2, 1, '2026-01-12 08:00:00.000', '2026-01-12 08:00:00.000', 1, 1);
insert into rep_reporte (uid, reporte, reporte_codigo, id_empresa, active, fechaCreacion, fechaModificacion, id_usuarioCreacion, id_usuarioModificacion) values
  ('rep-0001', 'Ventas por cliente', 'REP01', 2, 1, '2026-01-01 08:00:00.000', '2026-01-01 08:00:00.000', 1, 1),
  ('rep-0002', 'Compras por proveedor', 'REP02', 2, 1, '2026-01-02 08:00:00.000', '2026-01-02 08:00:00.000', 1, 1),
  ('rep-0003', 'Existencias', 'REP03', 2, 1, '2026-01-03 08:00:00.000', '2026-01-03 08:00:00.000', 1, 1),
  ('rep-0004', 'Cartera vencida', 'REP04', 2, 1, '2026-01-04 08:00:00.000', '2026-01-04 08:00:00.000', 1, 1);
insert into rep_campoReporte (uid, campoReporte, campoReporte_codigo, active, fechaCreacion, fechaModificacion, id_usuarioCreacion, id_usuarioModificacion) values
  ('cam-0001', 'Cliente', 'CAM01', 1, '2026-01-01 08:00:00.000', '2026-01-01 08:00:00.000', 1, 1),
  ('cam-0002', 'Fecha', 'CAM02', 1, '2026-01-02 08:00:00.000', '2026-01-02 08:00:00.000', 1, 1),
  ('cam-0003', 'Valor', 'CAM03', 1, '2026-01-03 08:00:00.000', '2026-01-03 08:00:00.000', 1, 1);
insert into rep_opcionReporte (uid, opcionReporte, opcionReporte_codigo, active, fechaCreacion, fechaModificacion, id_usuarioCreacion, id_usuarioModificacion) values
  ('opc-0001', 'Exportar a PDF', 'OPC01', 1, '2026-01-01 08:00:00.000', '2026-01-01 08:00:00.000', 1, 1),
  ('opc-0002', 'Agrupar por mes', 'OPC02', 1, '2026-01-02 08:00:00.000', '2026-01-02 08:00:00.000', 1, 1);
update rep_categoria set active=0 where uid='cat-0012';
insert into gen_registroPorDefecto values ('cat-0001'), ('rep-0001');
